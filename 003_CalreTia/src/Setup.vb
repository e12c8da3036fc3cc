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
End Class
