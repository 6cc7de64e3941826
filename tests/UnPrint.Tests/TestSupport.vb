' Dialogs.Run(action[, onDialog]) runs action on the test thread; each modal form or message box it opens is recorded as "title|labErrorNO|message text", handed to onDialog (if given: fill, click, or set DialogResult, e.g. Yes on a message box) and then closed; returns the records.
Imports System.Reflection

Public Module Dialogs
    Public Function Run(ByVal action As Action, Optional ByVal onDialog As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim handled As New HashSet(Of Form)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' Only the innermost open dialog, so an outer one is handled after the ones it opened have closed.
                Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(o) o.Modal)
                If f IsNot Nothing AndAlso handled.Add(f) Then
                    Dim found() As Control = f.Controls.Find("labErrorNO", True)
                    Dim textField As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    seen.Add(f.Text & "|" & If(found.Length > 0, found(0).Text, "") & "|" & If(textField Is Nothing, "", CStr(textField.GetValue(f))))
                    Dim dialog As Form = f
                    ' Out of Tick, so a dialog that onDialog opens is seen by a later Tick.
                    f.BeginInvoke(New MethodInvoker(
                        Sub()
                            Try
                                If onDialog IsNot Nothing Then onDialog(dialog)
                            Finally
                                If Not dialog.IsDisposed AndAlso dialog.Visible Then dialog.Close()
                            End Try
                        End Sub))
                End If
            End Sub
        timer.Start()
        Try
            action()
        Finally
            timer.Stop()
            timer.Dispose()
        End Try
        Return seen
    End Function
End Module

' What the tests reach of the program by reflection: mdlMain's start-up check, and the protected On... methods that a user's action calls.
Public Module Program
    ''' <summary>mdlMain.CheckSysFiles: the start-up check that loads the users, the configured editions and queries.</summary>
    Public Sub CheckSysFiles()
        GetType(frmMain).Assembly.GetType("UnPrint.mdlMain").GetMethod("CheckSysFiles", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
    End Sub

    ''' <summary>Raises a control's event through its protected On... method (OnClick, OnMouseMove, ...), as the user's action does.</summary>
    Public Sub Raise(ByVal c As Control, ByVal onEvent As String, ByVal e As EventArgs)
        c.GetType().GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {e})
    End Sub
End Module
