' Runs a form whose two buttons each call TestException on a new CExcComponent and show any error
' in a message box, one button through On Error handling and the other through Try/Catch.
Option Strict On
Option Explicit On 
Imports System
Imports System.ComponentModel
Imports System.Threading
Imports ExcComponent

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    <STAThread()> Shared Sub Main()
        Application.Run(New Form1())
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        On Error GoTo ErrorHandler
        Dim Exc As New CExcComponent
        Exc.TestException()
        ' Without this exit, a successful call would fall through into ErrorHandler.
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description & ControlChars.NewLine & Err.Source)
    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Try
            Dim Exc As New CExcComponent
            Exc.TestException()
        Catch ex As Exception
            ' ex.ToString adds the exception type and stack trace to the message.
            MsgBox(ex.Message & ControlChars.NewLine & ex.Source & ControlChars.NewLine & ex.ToString)
        End Try
    End Sub


End Class
