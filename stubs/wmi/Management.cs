// Stand-in for the WMI service and the System.Management library, with only what ExThermoClass
// calls. Mono's own library throws NotImplementedException from its searcher; this build is put
// before it with MONO_PATH (run-tests.sh and the README's start command).
// The objects of a class are in the text file <temp folder>/WMI/<namespace>/<class>, e.g.
// WMI/root/cimv2/Win32_VideoController, written by a tester or published by the
// OpenHardwareMonitor and LibreHardwareMonitor stand-ins: objects are separated by blank lines,
// one property a line as Name="text", Name={1,2,3} (a byte array) or Name=45.5 (a number).
// Queries: SELECT * FROM <class> [WHERE <property> = 'text' | != 'text' [AND ...]], with \\ and
// \' in the text; names and texts compare without case, as WMI does.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text.RegularExpressions;

namespace System.Management
{
    public class ObjectQuery
    {
        internal string QueryString;
    }

    public class SelectQuery : ObjectQuery
    {
        public SelectQuery(string queryOrClassName)
        {
            QueryString = queryOrClassName.Trim().Contains(" ") ? queryOrClassName : "SELECT * FROM " + queryOrClassName;
        }
    }

    public class ManagementObjectSearcher
    {
        public static readonly string DataFolder = Path.Combine(Path.GetTempPath(), "WMI");
        private readonly string scope;
        private readonly string query;

        public ManagementObjectSearcher() : this("root\\cimv2", "") { }

        public ManagementObjectSearcher(ObjectQuery query) : this("root\\cimv2", query.QueryString) { }

        public ManagementObjectSearcher(string scope, string queryString)
        {
            this.scope = scope;
            query = queryString;
        }

        public ManagementObjectCollection Get()
        {
            var found = new List<ManagementObject>();
            Match from = Regex.Match(query, @"\bFROM\s+(\w+)(?:\s+WHERE\s+(.*))?$", RegexOptions.IgnoreCase | RegexOptions.Singleline);
            if (!from.Success) throw new ArgumentException("Invalid query: " + query);
            string file = DataFolder;
            foreach (string part in scope.Split('\\').Where(p => p != "" && p != ".").Concat(new[] { from.Groups[1].Value }))
            {
                file = Directory.Exists(file) ? Directory.EnumerateFileSystemEntries(file).FirstOrDefault(f => string.Equals(Path.GetFileName(f), part, StringComparison.OrdinalIgnoreCase)) : null;
                // A missing namespace or class gives an empty collection in this stub; real WMI
                // reports an invalid namespace or class with a ManagementException.
                if (file == null) return new ManagementObjectCollection(found);
            }
            var conditions = Regex.Matches(from.Groups[2].Value, @"(\w+)\s*(=|!=|<>)\s*'((?:[^'\\]|\\.)*)'").Cast<Match>()
                .Select(c => new { Property = c.Groups[1].Value, Text = Regex.Replace(c.Groups[3].Value, @"\\(.)", "$1"), Equal = c.Groups[2].Value == "=" }).ToList();
            foreach (string block in Regex.Split(File.ReadAllText(file).Trim(), @"\r?\n\s*\r?\n"))
            {
                var mo = new ManagementObject(block);
                if (conditions.All(c => string.Equals(mo.Text(c.Property), c.Text, StringComparison.OrdinalIgnoreCase) == c.Equal))
                    found.Add(mo);
            }
            return new ManagementObjectCollection(found);
        }
    }

    public class ManagementObjectCollection : IEnumerable
    {
        private readonly List<ManagementObject> objects;

        internal ManagementObjectCollection(List<ManagementObject> objects)
        {
            this.objects = objects;
        }

        public ManagementObjectEnumerator GetEnumerator()
        {
            return new ManagementObjectEnumerator(objects.GetEnumerator());
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public class ManagementObjectEnumerator : IEnumerator, IDisposable
        {
            private List<ManagementObject>.Enumerator inner;

            internal ManagementObjectEnumerator(List<ManagementObject>.Enumerator inner)
            {
                this.inner = inner;
            }

            public ManagementBaseObject Current => inner.Current;

            object IEnumerator.Current => Current;

            public bool MoveNext() => inner.MoveNext();

            public void Reset() => throw new NotSupportedException();

            public void Dispose() { }
        }
    }

    public class ManagementBaseObject
    {
        private readonly Dictionary<string, object> values = new Dictionary<string, object>(StringComparer.OrdinalIgnoreCase);

        internal ManagementBaseObject(string block)
        {
            foreach (string line in block.Split('\n').Select(l => l.Trim()).Where(l => l.Contains("=")))
            {
                string name = line.Substring(0, line.IndexOf('=')).Trim(), value = line.Substring(line.IndexOf('=') + 1).Trim();
                // Every unquoted value that is not in braces becomes a float here, whereas real
                // WMI returns each property in its CIM type, such as UInt32 or String.
                if (value.StartsWith("\"") && value.Length > 1)
                    values[name] = value.Substring(1, value.Length - 2);
                else if (value.StartsWith("{"))
                    values[name] = value.Trim('{', '}').Split(new[] { ',' }, StringSplitOptions.RemoveEmptyEntries).Select(b => byte.Parse(b.Trim())).ToArray();
                else
                    values[name] = float.Parse(value, CultureInfo.InvariantCulture);
            }
        }

        /// <summary>
        /// A property absent from the block throws KeyNotFoundException in this stub; the real
        /// indexer throws ManagementException for an unknown property.
        /// </summary>
        public object this[string propertyName] => values[propertyName];

        public PropertyDataCollection Properties => new PropertyDataCollection(this);

        internal string Text(string propertyName)
        {
            return values.TryGetValue(propertyName, out object value) ? Convert.ToString(value, CultureInfo.InvariantCulture) : null;
        }
    }

    public class ManagementObject : ManagementBaseObject
    {
        internal ManagementObject(string block) : base(block) { }
    }

    public class PropertyDataCollection
    {
        private readonly ManagementBaseObject owner;

        internal PropertyDataCollection(ManagementBaseObject owner)
        {
            this.owner = owner;
        }

        public PropertyData this[string propertyName] => new PropertyData(owner[propertyName]);
    }

    public class PropertyData
    {
        internal PropertyData(object value)
        {
            Value = value;
        }

        public object Value { get; }
    }
}
