Imports System.Collections.Generic
Imports System.Reflection

' Reaches what the form keeps private, and answers the modal windows it opens.
Public Module UI

    Public Function Camera(ByVal f As Form1) As QSICameraLib.CCDCameraClass
        Return CType(GetType(Form1).GetField("cam", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), QSICameraLib.CCDCameraClass)
    End Function

    ' Calls a protected On... method of a control, as the window system does for a user.
    Public Sub Raise(ByVal c As Object, ByVal method As String, ByVal e As EventArgs)
        c.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, New Object() {e})
    End Sub

    ' Runs act; each modal window opened meanwhile is listed as "caption: message" and handed to
    ' answer, or closed when there is none.
    Public Function Dialogs(ByVal act As Action, Optional ByVal answer As Action(Of Form) = Nothing) As List(Of String)
        Dim seen As New List(Of String)
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each d As Form In New List(Of Form)(Application.OpenForms.Cast(Of Form)())
                                   If d.Modal AndAlso Not d.IsDisposed Then
                                       Dim text As FieldInfo = d.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       seen.Add(d.Text & ": " & If(text Is Nothing, "", CStr(text.GetValue(d))))
                                       If answer Is Nothing Then d.Close() Else answer(d)
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            act()
        Finally
            t.Dispose()
        End Try
        Return seen
    End Function

    ' Types the file name into a file dialog and presses its Save or Open button.
    Public Sub Answer(ByVal dialog As FileDialog, ByVal path As String)
        Dim flags As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Instance
        CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(dialog), ComboBox).Text = path
        CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(dialog), Button).PerformClick()
    End Sub

    Public Function NewForm() As Form1
        Dim f As New Form1()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

End Module
