Imports System.ComponentModel
Imports System.Configuration.Install
Imports System.Data.OleDb


<RunInstallerAttribute(True)> _
Public Class InstallerCustom
    Inherits Installer

    'Requise par le Concepteur de composants Windows
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()
        ' Élément requis pour la prise en charge du Concepteur de composants
        InitializeComponent()
    End Sub

    'Installer remplace la méthode Dispose de base pour nettoyer la liste des composants.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'REMARQUE : la procédure suivante est requise par le Concepteur de composants Windows
    'Elle peut être modifiée à l'aide du Concepteur de composants Windows.  
    'Ne la modifiez pas à l'aide de l'éditeur de code.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
    End Sub

    Public Overrides Sub Install(ByVal savedState As System.Collections.IDictionary)
        MyBase.Install(savedState)
        ' Add throws if TargetDir is already saved, and a missing DP_TargetDir parameter makes
        ' ToString fail the install.
        savedState.Add("TargetDir", Me.Context.Parameters("DP_TargetDir").ToString())

        UpdateDBWithLicence(Me.Context.Parameters("DP_TargetDir").ToString())

    End Sub

    Private Sub UpdateDBWithLicence(ByVal sDbPath As String)
        ' sDbPath must end with a backslash, so C:\App\ gives C:\App\Access\welleRio.mdb.
        Dim ConnStr As String = "provider=Microsoft.Jet.OLEDB.4.0;" & _
                 "Data source = " & sDbPath & "Access\welleRio.mdb;" & _
                 "Persist Security Info=False;" & _
                 "Jet OLEDB:Database Password=<database-password>"

        Dim Cnx As New OleDbConnection(ConnStr)
        Cnx.Open()
        Dim oleComm As OleDbCommand
        ' With no WHERE clause, every configuration row gets the same key.
        oleComm = New OleDbCommand("Update mntConfiguration set mntLicenceKey=?", Cnx)
        ' OLE DB binds ? by position, so the parameter name is ignored. The / in the format
        ' becomes the current culture's date separator.
        oleComm.Parameters.AddWithValue("@LicenceKey", "NONE" & DateTime.Now.ToString("yy/MM/dd"))
        oleComm.ExecuteNonQuery()

        Cnx.Close()
    End Sub
End Class
