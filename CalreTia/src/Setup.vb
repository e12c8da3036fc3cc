Public Class Setup
  ''' <summary>
  ''' Shared access to SETTINGS. Setting it replaces the settings used everywhere, including message
  ''' captions.
  ''' </summary>
  Shared Property GeneralSettings() As GeneralSettings
    Get
      Return SETTINGS
    End Get

    Set(ByVal value As GeneralSettings)
      SETTINGS = value
    End Set
  End Property

  ''' <summary>
  ''' Points SETTINGS at the given database (what New X(bAccessDatabase, strConn) asks for), creating
  ''' the settings if the host has not set them yet.
  ''' </summary>
  Friend Shared Sub UseDatabase(ByVal bAccessDatabase As Boolean, ByVal strConn As String)
    If SETTINGS Is Nothing Then SETTINGS = New GeneralSettings(strConn, bAccessDatabase, Now, "")
    SETTINGS.IsAccessDb = bAccessDatabase
    SETTINGS.DbConnStr = strConn
  End Sub
End Class
