' Runs an action the way a user answers its message boxes: Yes to a question, OK to a notice;
' any other modal window (a folder dialog) is cancelled.
Friend Module Answer

    ''' <summary>
    ''' Starts a background poller, runs the action on the calling thread, then stops the poller and
    ''' returns the message texts in the order the boxes were answered.
    ''' </summary>
    Function Messages(action As Action) As List(Of String)
        Dim texts As New List(Of String)
        Dim stopEvent As New Threading.ManualResetEvent(False)
        Dim answerer As New Threading.Thread(
            Sub()
                ' WaitOne(100) returns False until stopEvent is set, so the scan repeats every 100
                ' ms. Errors from forms closing mid-scan are swallowed so polling goes on.
                Do While Not stopEvent.WaitOne(100)
                    Try
                        For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                            box.BeginInvoke(CType(
                                Sub()
                                    ' A box that was already answered can still be listed and
                                    ' queued again on the next scan; the Visible check keeps its
                                    ' text from being recorded twice.
                                    If box.Visible Then
                                        texts.Add(CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
                                        box.DialogResult = DialogResult.Yes
                                    End If
                                End Sub, Action))
                        Next
                        For Each other As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal AndAlso f.GetType().Name <> "MessageBoxForm").ToList()
                            other.BeginInvoke(CType(Sub() If other.Visible Then other.DialogResult = DialogResult.Cancel, Action))
                        Next
                    Catch ex As Exception
                    End Try
                Loop
            End Sub)
        answerer.Start()
        action()
        stopEvent.Set()
        answerer.Join()
        Return texts
    End Function

End Module
