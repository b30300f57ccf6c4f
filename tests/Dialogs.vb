Imports System.Linq
Imports System.Reflection
Imports System.Windows.Forms

' Mono's MsgBox, SaveFileDialog and OpenFileDialog are managed forms: this answers them from a
' timer while the window's code waits on them, recording each message and giving each file
' dialog FileName.
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly fileName As String
    Private done As Boolean
    Private WithEvents timer As New Timer With {.Interval = 100}

    Public Sub New(Optional fileName As String = Nothing)
        Me.fileName = fileName
        ' Takes in a quit message that SQLTool終了 (Application.Exit) may have left for this thread,
        ' which would end the next dialog at once.
        Application.DoEvents()
        timer.Start()
    End Sub

    Private Sub Answer(sender As Object, e As EventArgs) Handles timer.Tick
        ' Mono may still tick a timer whose thread's message loop has ended.
        If done Then Return
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            Select Case f.GetType().Name
                Case "MessageBoxForm"
                    Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                    f.Close()
                Case "DialogForm"
                    f.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = fileName
                    f.Controls.OfType(Of Button)().First(Function(b) b.Text = "Save" OrElse b.Text = "Open").PerformClick()
            End Select
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        done = True
        timer.Dispose()
    End Sub
End Class
