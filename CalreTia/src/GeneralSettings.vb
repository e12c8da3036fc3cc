''' <summary>
''' Holds shared settings, all set by the constructor except DsReference, which stays Nothing until
''' assigned from outside.
''' </summary>
Public Class GeneralSettings

    Public DbConnStr As String = ""
    Public IsAccessDb As Boolean = False
    ''' <summary>
    ''' The local Now default is always replaced by the constructor's serverDateTime argument.
    ''' </summary>
    Public ServerDateTime As Date = Now
    Public MsgCaption As String = ""
    Public DsReference As DataSet = Nothing

    Public Sub New(ByVal dbConnStr As String, ByVal isAccessDb As Boolean, ByVal serverDateTime As Date, ByVal msgCaption As String)
        Me.DbConnStr = dbConnStr
        Me.IsAccessDb = isAccessDb
        Me.MsgCaption = msgCaption
        Me.ServerDateTime = serverDateTime
    End Sub

End Class
