Option Strict Off
Option Explicit On 


Imports VB = Microsoft.VisualBasic
Imports System.io
Imports System.Data.oledb
Imports System.Data.sqlclient
Imports System.String


Imports BI

Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


End Class
