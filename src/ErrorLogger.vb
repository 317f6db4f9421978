Imports System.IO

''' <summary>
''' Writes dated lines to a log file that keeps only its newest MaxLines lines.
''' </summary>
Public Class ErrorLogger
    Private ReadOnly _MaxLines As Integer

    Public ReadOnly Property LogFileName As String

    Public Sub New(FileName As String, MaxLines As Integer)
        LogFileName = FileName
        _MaxLines = MaxLines
    End Sub

    ''' <summary>
    ''' Adds Message, with date and time, as one line of the log; ShowMessage also shows it in a box.
    ''' </summary>
    Public Sub Logit(Message As String, ShowMessage As Boolean)
        Dim Lines As New List(Of String)
        If File.Exists(LogFileName) Then Lines.AddRange(File.ReadAllLines(LogFileName))
        Lines.Add(Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & Message.Replace(vbCr, "").Replace(vbLf, " "))
        File.WriteAllLines(LogFileName, Lines.Skip(Math.Max(0, Lines.Count - _MaxLines)))
        If ShowMessage Then MsgBox(Message, MsgBoxStyle.Exclamation)
    End Sub
End Class
