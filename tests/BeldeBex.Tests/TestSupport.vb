Option Strict Off

<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' One database per test class on the SQL Server stand-in, made from the shipped schema script,
''' and user maintenance's module state pointed at it as Sub Main leaves it after the licence check.
''' </summary>
Public Class UserMaintenanceDb
    Inherits StandInDatabase

    Public ReadOnly OfficeFolder As String

    Public Sub New()
        MyBase.New("BeldeBexTests")
        OfficeFolder = IO.Path.Combine(IO.Path.GetTempPath(), Name & "-office")
        IO.Directory.CreateDirectory(OfficeFolder)
        Environment.SetEnvironmentVariable("WELLERIO_OFFICE_OUT", OfficeFolder)
    End Sub

    ''' <summary>Module state as Sub Main leaves it: SQL Server mode, administrator 1 logged in, licence check cleared.</summary>
    Public Sub Apply(Optional licenceUsers As Integer = 0)
        mbAccessDatabase = False
        mstrConn = ConnectionString
        mbLicenceCheckOn = False
        mbLicenceFailure = False
        mintLicenceUsers = licenceUsers
        mintCurrentUsers = 0
        mstrCurrentUserId = "1"
        mstrCurrentPassword = "changeme"
    End Sub

    ''' <summary>A person saved through BeldeBex's own Person class; returns the new id.</summary>
    Public Function AddPerson(surname As String, forenames As String, Optional email As String = "") As Integer
        Dim p As New Person(False, ConnectionString)
        p.PersonSurname = surname
        p.PersonForenames = forenames
        p.PersonEmail = email
        If Not p.Update(0, True) Then Throw New Exception("person not saved")
        Return p.PersonId
    End Function

    ''' <summary>A user saved through BeldeBex's own User class, with the person's id.</summary>
    Public Sub AddUser(id As Integer, userName As String, password As String, access As Integer)
        Dim u As New User(False, ConnectionString)
        u.UserId = id
        u.UserName = userName
        u.UserPassword = password
        u.UserAccess = access
        If Not u.Update(id, True) Then Throw New Exception("user not saved")
    End Sub
End Class

''' <summary>Calls a form's (or module's) own event handler by name.</summary>
Public Module FormHandlers
    Public Sub Click(target As Object, handler As String)
        target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, New Object() {Nothing, EventArgs.Empty})
    End Sub
End Module

''' <summary>
''' User maintenance's start reads the signed-in user from its own command line, so this process (the test
''' assembly is also an exe) is started with /user= /pwd=: the start's GetCommandLineDetails, the database
''' named by BELDEBEX_SCENARIO_CONN, then a person added through the personnel forms; prints the new list row's id.
''' </summary>
Public Module Scenario
    Public Sub Main(args() As String)
        If Not GetCommandLineDetails() Then Exit Sub
        mbAccessDatabase = False
        mstrConn = Environment.GetEnvironmentVariable("BELDEBEX_SCENARIO_CONN")
        Answerer.Run(Sub(d)
                         d.OnForm(Of frmPersonnelDetails)(Sub(f)
                                                              f.txtSurname.Text = "Addams"
                                                              f.txtForenames.Text = "Mo"
                                                              f.txtContactEmail.Text = "mo.addams@example.com"
                                                              f.ntxStandardRate.Text = "45.50"
                                                              Click(f, "btnOKClick")
                                                          End Sub)
                     End Sub,
                     Sub()
                         Using sel As New frmPersonnelSelect
                             Click(sel, "btnPersonnelAddClick")
                             Console.WriteLine(sel.lvwPersonnelSelect.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "Addams, Mo").Tag)
                         End Using
                     End Sub)
    End Sub
End Module
