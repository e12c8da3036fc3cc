''' <summary>
''' Holds one meeting document row in memory, one property per column, with no logic of its own.
''' Documents.RetrieveRelated fills it from the database and Documents.Update reads it back. Update
''' acts on the DocumentDeleted, DocumentAdded and DocumentModified flags that the caller sets. It
''' uses RecordRetrievedDate to detect edits that others made after the load.
''' </summary>
Public Class Document
    ''' <summary>
    ''' Parent key; RetrieveRelated selects rows by it and Update writes it back to
    ''' mtgMeetingSequenceId.
    ''' </summary>
    Dim mintMeetingSequenceId As Integer
    Dim mintMeetingId As Integer
    ''' <summary>
    ''' Matches the database row in Update and keys the Documents collection, so it must be unique
    ''' within one meeting sequence; an added document keeps this id, so the caller supplies it.
    ''' </summary>
    Dim mintDocumentId As Integer
    Dim mstrDocumentName As String
    Dim mstrDocumentDesc As String
    ''' <summary>
    ''' Trimmed on load. On Access an empty path is saved as a single space, which the trim on the
    ''' next load turns back into an empty string.
    ''' </summary>
    Dim mstrDocumentPath As String
    Dim mstrDocumentVersion As String
    ''' <summary>
    ''' Author and modifier ids load as 0 when the stored value is not numeric.
    ''' </summary>
    Dim mintDocumentAuthor As Integer
    ''' <summary>
    ''' Date.MinValue stands for no date: it is read from null or unparsable values and written back
    ''' as DBNull.
    ''' </summary>
    Dim mdatDocumentDateAdded As Date
    Dim mdatDocumentDate As Date
    Dim mbDocumentMSP As Boolean
    Dim mstrDocumentMSPSection As String
    Dim mintDocumentMSPOption As Integer
    ''' <summary>
    ''' Server time selected together with the row at load; Update abandons the save when the stored
    ''' modified date is later than this.
    ''' </summary>
    Dim mdatRecordRetrievedDate As Date
    Dim mdatDocumentModifiedDate As Date
    Dim mintDocumentModifiedBy As Integer
    ''' <summary>
    ''' Update handles deletion first, then DocumentAdded ahead of DocumentModified; a document with
    ''' none of the three flags set is left untouched.
    ''' </summary>
    Dim mbDocumentDeleted As Boolean
    Dim mbDocumentAdded As Boolean
    Dim mbDocumentModified As Boolean

    Public Property DocumentDeleted() As Boolean
        Get
            Return mbDocumentDeleted
        End Get
        Set(ByVal Value As Boolean)
            mbDocumentDeleted = Value
        End Set
    End Property
    Public Property DocumentAdded() As Boolean
        Get
            Return mbDocumentAdded
        End Get
        Set(ByVal Value As Boolean)
            mbDocumentAdded = Value
        End Set
    End Property
    Public Property DocumentModified() As Boolean
        Get
            Return mbDocumentModified
        End Get
        Set(ByVal Value As Boolean)
            mbDocumentModified = Value
        End Set
    End Property
    Public Property MeetingSequenceId() As Integer
        Get
            Return mintMeetingSequenceId
        End Get
        Set(ByVal Value As Integer)
            mintMeetingSequenceId = Value
        End Set
    End Property
    Public Property MeetingId() As Integer
        Get
            Return mintMeetingId
        End Get
        Set(ByVal Value As Integer)
            mintMeetingId = Value
        End Set
    End Property
    Public Property DocumentId() As Integer
        Get
            Return mintDocumentId
        End Get
        Set(ByVal Value As Integer)
            mintDocumentId = Value
        End Set
    End Property
    Public Property DocumentName() As String
        Get
            Return mstrDocumentName
        End Get
        Set(ByVal Value As String)
            mstrDocumentName = Value
        End Set
    End Property
    Public Property DocumentDesc() As String
        Get
            Return mstrDocumentDesc
        End Get
        Set(ByVal Value As String)
            mstrDocumentDesc = Value
        End Set
    End Property
    Public Property DocumentPath() As String
        Get
            Return mstrDocumentPath
        End Get
        Set(ByVal Value As String)
            mstrDocumentPath = Value
        End Set
    End Property
    Public Property DocumentVersion() As String
        Get
            Return mstrDocumentVersion
        End Get
        Set(ByVal Value As String)
            mstrDocumentVersion = Value
        End Set
    End Property
    Public Property DocumentAuthor() As Integer
        Get
            Return mintDocumentAuthor
        End Get
        Set(ByVal Value As Integer)
            mintDocumentAuthor = Value
        End Set
    End Property
    Public Property DocumentDateAdded() As Date
        Get
            Return mdatDocumentDateAdded
        End Get
        Set(ByVal Value As Date)
            mdatDocumentDateAdded = Value
        End Set
    End Property
    Public Property DocumentDate() As Date
        Get
            Return mdatDocumentDate
        End Get
        Set(ByVal Value As Date)
            mdatDocumentDate = Value
        End Set
    End Property
    Public Property DocumentMSP() As Boolean
        Get
            Return mbDocumentMSP
        End Get
        Set(ByVal Value As Boolean)
            mbDocumentMSP = Value
        End Set
    End Property
    Public Property DocumentMSPSection() As String
        Get
            Return mstrDocumentMSPSection
        End Get
        Set(ByVal Value As String)
            mstrDocumentMSPSection = Value
        End Set
    End Property
    Public Property DocumentMSPOption() As Integer
        Get
            Return mintDocumentMSPOption
        End Get
        Set(ByVal Value As Integer)
            mintDocumentMSPOption = Value
        End Set
    End Property
    Public Property RecordRetrievedDate() As Date
        Get
            Return mdatRecordRetrievedDate
        End Get
        Set(ByVal Value As Date)
            mdatRecordRetrievedDate = Value
        End Set
    End Property
    Public Property DocumentModifiedDate() As Date
        Get
            Return mdatDocumentModifiedDate
        End Get
        Set(ByVal Value As Date)
            mdatDocumentModifiedDate = Value
        End Set
    End Property
    Public Property DocumentModifiedBy() As Integer
        Get
            Return mintDocumentModifiedBy
        End Get
        Set(ByVal Value As Integer)
            mintDocumentModifiedBy = Value
        End Set
    End Property
End Class
