using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.Serialization;

namespace FanduinaV3CS.Tests
{
    // Reaches the program's private handlers and fields the way its own events do.
    internal static class Harness
    {
        public static object Call(object target, string method, params object[] args)
        {
            Type type = target as Type ?? target.GetType();
            MethodInfo info = type.GetMethod(method, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
            return info.Invoke(target is Type ? null : target, args);
        }

        public static T Field<T>(object target, string name)
        {
            Type type = target as Type ?? target.GetType();
            FieldInfo info = type.GetField(name, BindingFlags.Instance | BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public);
            return (T)info.GetValue(target is Type ? null : target);
        }

        public static void SetField(Type type, string name, object value)
        {
            type.GetField(name, BindingFlags.Static | BindingFlags.NonPublic | BindingFlags.Public).SetValue(null, value);
        }

        // A controller window on its simulated board VRT<n>, polled as timerVRT would poll it.
        public static FanduinoInterface ConnectVrt(int ficNum)
        {
            FanduinoInterface fic = new FanduinoInterface();
            fic.FicNum = ficNum;
            fic.Show();
            fic.PortName = "VRT" + ficNum;
            fic.PortConnect();
            return fic;
        }

        // The manager started with its saved settings, controller 0 connected to VRT0 in its window.
        public static MainForm StartOnVrt0()
        {
            SaveSettings();
            MainForm main = new MainForm();
            main.Show();
            MainForm.Fic[0].PortName = "VRT0";
            MainForm.Fic[0].PortConnect();
            return main;
        }

        public static void Poll(FanduinoInterface fic, int ticks)
        {
            for (int i = 0; i < ticks; i++)
            {
                Call(fic, "timerVRT_Tick", fic, EventArgs.Empty);
            }
        }

        // Runs the action, answering each message box it shows; gives their texts.
        public static System.Collections.Generic.List<string> Messages(Action action)
        {
            var texts = new System.Collections.Generic.List<string>();
            var stop = new System.Threading.ManualResetEvent(false);
            System.Threading.Thread answer = new System.Threading.Thread(() =>
            {
                while (!stop.WaitOne(100))
                {
                    try
                    {
                        foreach (Form box in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm").ToList())
                        {
                            box.BeginInvoke((Action)(() => { if (box.Visible) { texts.Add(Field<string>(box, "msgbox_text")); box.DialogResult = DialogResult.OK; } }));
                        }
                        // Any other modal window (a file dialog) is cancelled and named by its type.
                        foreach (Form other in Application.OpenForms.Cast<Form>().Where(f => f.Modal && f.GetType().Name != "MessageBoxForm").ToList())
                        {
                            other.BeginInvoke((Action)(() => { if (other.Visible) { texts.Add(other.GetType().Name); other.DialogResult = DialogResult.Cancel; } }));
                        }
                    }
                    catch (Exception)
                    {
                    }
                }
            });
            answer.Start();
            action();
            stop.Set();
            answer.Join();
            return texts;
        }

        // Settings.xml as the program saves it, so that starting reads it without a warning box.
        public static void SaveSettings()
        {
            Directory.CreateDirectory("Settings");
            using (FileStream stream = File.Create("Settings/Settings.xml"))
            {
                new XmlSerializer(typeof(FanduinaSettings)).Serialize(stream, new FanduinaSettings());
            }
        }
    }
}
