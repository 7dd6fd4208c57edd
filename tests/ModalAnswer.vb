Imports System.Reflection

' Every test works on the shared module FL3DCom, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helper: answers every modal MsgBox or dialog that a test's action shows (as a user would
''' press a button) and keeps the texts they showed.
''' </summary>
Public Class ModalAnswer
    Public Shared Function Run(ByVal answer As DialogResult, ByVal action As Action) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If f.Modal Then
                        Dim fi = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        seen.Add(If(fi Is Nothing, f.Text, CStr(fi.GetValue(f))))
                        f.DialogResult = answer
                    End If
                Next
            End Sub
        t.Start()
        Try
            action()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return seen
    End Function
End Class
