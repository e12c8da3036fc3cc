Imports VB = Microsoft.VisualBasic
Imports CalreTia.DataHandler

Public Class frmVelvidexAbout


    Private Sub btnOK_Click( _
        ByVal sender As Object, _
        ByVal e As System.EventArgs) Handles btnOK.Click
        Close()
    End Sub
    Private Sub frmVelvidexAbout_Load( _
        ByVal sender As System.Object, _
        ByVal e As System.EventArgs) Handles MyBase.Load

        Dim dtmDatePart As Date
        Dim dtmStartDate As Date
        Dim dtmExpiryDate As Date
        Dim lngExpiryMonthCount As Integer
        Dim lngRemainingDays As Integer
        Dim strLicenceText As String
        Dim lngLicencePeriod As Integer

        Dim strVersion As String = System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString
        lblControlVersion.Text = strVersion
        lblLicenceCompany.Text = mstrLicenceCompany
        ' An empty company name shows the entry button in place of the label, so exactly one of
        ' the two is visible.
        If mstrLicenceCompany = "" Then
            lblLicenceCompany.Visible = False
            btnLicenceCompany.Visible = True
        Else
            lblLicenceCompany.Visible = True
            btnLicenceCompany.Visible = False
        End If
        'check licencing and display details on form
        If mbLicenceCheckOn Then
            'get the licence period
            lngLicencePeriod = 0

            ' With the period set to zero just above, this block is skipped. If it runs, the count
            ' is the days from today to start plus period: a 30-day period, 20 days in, gives 10.
            If lngLicencePeriod > 0 Then
                ' Start date
                dtmStartDate = CDate(modCryptography.GetLicenceStart(mstrLicenceKey))
                ' Expiry date
                dtmExpiryDate = DateAdd(DateInterval.Day, lngLicencePeriod, dtmStartDate)
                '  Current date
                dtmDatePart = CDate(System.DateTime.Today)
                ' Expiry month count
                lngExpiryMonthCount = DateDiff(DateInterval.Day, dtmDatePart, dtmExpiryDate, FirstDayOfWeek.Sunday, FirstWeekOfYear.Jan1)
                ' Remaining days
                lngRemainingDays = lngLicencePeriod - lngExpiryMonthCount + 1
                ' The clamp acts on lngRemainingDays only; the message text uses the day count.
                If lngRemainingDays < 1 Then lngRemainingDays = 1
                strLicenceText = "You have " & lngExpiryMonthCount.ToString & " days remaining of your software evaluation."
                lblLicence.Visible = True
                lblLicence.Text = strLicenceText
            End If
        End If
        lblControl6.Text = "Copyright " & Chr(169) & " Lornero Limited 2007"
        'If user is an administrator then show license and database locators
        If VelvidexUser.UserAccess = 0 Then
            btnFindDatabase.Visible = True
            btnLicense.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Opens the licence entry form modally, then disposes it.
    ''' </summary>
    Private Sub btnLicenseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnLicense.Click
        Dim frmLicenceEntry As frmWelleRioLicenceEntry
        frmLicenceEntry = New frmWelleRioLicenceEntry
        frmLicenceEntry.ShowDialog()
        ' A form shown with ShowDialog is hidden, not disposed, when it closes, so it is disposed
        ' here explicitly.
        frmLicenceEntry.Dispose()
        frmLicenceEntry = Nothing

    End Sub
    ''' <summary>
    ''' Opens the database locator modally, then disposes it the same way as the licence form.
    ''' </summary>
    Private Sub btnFindDatabase_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnFindDatabase.Click
        Dim frmLocateDatabase As frmWelleRioLocateDatabase
        frmLocateDatabase = New frmWelleRioLocateDatabase
        frmLocateDatabase.ShowDialog()
        frmLocateDatabase.Dispose()
        frmLocateDatabase = Nothing
    End Sub

    Private Sub btnLicenceCompany_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnLicenceCompany.Click
        Dim frmInput As frmInputBox
        Dim strInput As String
        Dim TextBox1 As System.Windows.Forms.TextBox
        Dim pData As CalreTia.DataHandler
        ' new form for input
        frmInput = New frmInputBox

        TextBox1 = New System.Windows.Forms.TextBox()
        With TextBox1
            .Size = New System.Drawing.Size(200, 16)
            .Location = New System.Drawing.Point(32, 32)
            ' A MaxLength of 30 caps the company name the user can type.
            .MaxLength = 30
            .AcceptsReturn = False
            .Multiline = False
            .Text = ""
        End With

        With frmInput
            .Text = "License Company Details"
            .grpFieldName.Text = "This product is licensed to :"
            ' The text box is added at run time, so the input form needs no field of its own for
            ' it.
            .grpFieldName.Controls.Add(TextBox1)
            .ShowDialog()

            If .UpdateField = True Then
                ' Reads the first control in the group, which is taken to be the text box added
                ' above.
                strInput = .grpFieldName.Controls.Item(0).Text
                ' Empty input changes nothing, so the entry button stays visible for another try.
                If strInput <> "" Then
                    mstrLicenceCompany = strInput
                    lblLicenceCompany.Text = mstrLicenceCompany
                    lblLicenceCompany.Visible = True
                    btnLicenceCompany.Visible = False
                    ' The stored name goes to the mntLicenceCompany field of mntConfiguration
                    ' through a handler built from the shared database flag and connection string.
                    pData = New CalreTia.DataHandler(mbAccessDatabase, mstrConn)
                    pData.UpdateDatabaseField("mntConfiguration", "mntLicenceCompany", "", strInput)
                End If

            End If


            .Dispose()
        End With
        frmInput = Nothing
    End Sub
End Class
