' Runs a new frmMain as the main form on an STA thread, building its controls in the constructor
' and freeing the components container on disposal.
Option Strict Off
Option Explicit On 


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    <System.STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain())
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Freed only on explicit disposal, because during finalization the managed components may
        ' already be collected.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private mstrSelectedTaskID As String = ""
    Private mstrCurrentTaskOption As String = ""

End Class
