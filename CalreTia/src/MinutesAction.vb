''' <summary>
''' Orders the actions recorded in meeting minutes by their ActionCode, and holds each action's
''' data. ActionComparer implements the non-generic IComparer, so it can be passed to routines such
''' as ArrayList.Sort. It splits each code at its last slash into a prefix and a final segment, so
''' that codes sharing a prefix sort by the number after the slash rather than by text.
''' MinutesAction is a plain set of read/write properties over private fields, and the comparer
''' reads only its ActionCode.
''' </summary>
Public Class ActionComparer
	Implements IComparer
	''' <summary>
	''' Returns -1, 0 or 1 when x sorts before, equal to or after y. For example, "M1/2" and "M1/10"
	''' share the prefix "M1", and 2 &lt; 10 gives -1, whereas a plain string comparison would put
	''' "M1/10" first.
	''' </summary>
	Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
		Dim strArray() As String
		Dim strArray2() As String
		Dim intValue1 As Integer
		Dim intValue2 As Integer
		Dim strPrefixX As String
		Dim strPrefixY As String

		' Any argument that is not a MinutesAction, including Nothing, compares as equal to the
		' other argument.
		If Not TypeOf x Is MinutesAction Or Not TypeOf y Is MinutesAction Then Return 0

		With CType(x, MinutesAction)
			' The prefix is everything before the last slash, so "A/B/3" gives "A/B". A code
			' without a slash leaves the prefix as Nothing.
			If .ActionCode.LastIndexOf("/") <> -1 Then strPrefixX = .ActionCode.Substring(0, .ActionCode.LastIndexOf("/"))
		End With

		With CType(y, MinutesAction)
			If .ActionCode.LastIndexOf("/") <> -1 Then strPrefixY = .ActionCode.Substring(0, .ActionCode.LastIndexOf("/"))
		End With

		' If either code lacks a slash, the whole codes are compared as strings and one of the
		' three returns below is taken.
		If strPrefixX Is Nothing Or strPrefixY Is Nothing Then
			With CType(x, MinutesAction)
				If .ActionCode < CType(y, MinutesAction).ActionCode Then
					Return -1
				End If

				If .ActionCode = CType(y, MinutesAction).ActionCode Then
					Return 0
				End If

				If .ActionCode > CType(y, MinutesAction).ActionCode Then
					Return 1
				End If
			End With
		End If

		' When the prefixes differ, their string order alone decides the result, whatever the last
		' segments are.
		If strPrefixX < strPrefixY Then
			Return -1
		ElseIf strPrefixX > strPrefixY Then
			Return 1
		Else

			' The last element of each split is the same text as the part after the last slash,
			' which was left out of the prefix.
			strArray = CType(x, MinutesAction).ActionCode.Split("/"c)
			strArray2 = CType(y, MinutesAction).ActionCode.Split("/"c)

			' A numeric trailing segment sorts before a non-numeric one. If both are non-numeric,
			' the whole codes are compared as strings.
			Dim bNumeric1 As Boolean = Integer.TryParse(strArray((strArray.Length - 1)), intValue1)
			Dim bNumeric2 As Boolean = Integer.TryParse(strArray2((strArray2.Length - 1)), intValue2)
			If bNumeric1 And Not bNumeric2 Then Return -1
			If bNumeric2 And Not bNumeric1 Then Return 1
			' This is reached only when neither last segment parses. For example, "A/x" against
			' "A/y" compares the full codes.
			If Not bNumeric1 Or Not bNumeric2 Then
				If CType(x, MinutesAction).ActionCode < CType(y, MinutesAction).ActionCode Then
					Return -1
				ElseIf CType(x, MinutesAction).ActionCode = CType(y, MinutesAction).ActionCode Then
					Return 0
				Else
					Return 1
				End If
			End If

			intValue1 = Convert.ToInt32(strArray((strArray.Length - 1)))
			intValue2 = Convert.ToInt32(strArray2((strArray2.Length - 1)))
			' Both segments parsed as integers, so the order is numeric. "A/07" and "A/7" both
			' give 7 and return 0, so they count as equal for sorting.
			If intValue1 < intValue2 Then
				Return -1
			ElseIf intValue1 = intValue2 Then
				Return 0
			Else
				Return 1
			End If
		End If
	End Function
End Class
''' <summary>
''' Holds the data for one action from meeting minutes; each setter stores its value as given and
''' runs no other code.
''' </summary>
Public Class MinutesAction

	Private mintMeetingSequenceId As Integer
	Private mintActionId As Integer
	Private mintMeetingId As Integer
	Private mstrActionCode As String
	Private mdatActionDate As DateTime
	Private mstrActionDetails As String
	Private mintActionOwner As Integer
	Private mstrActionStatus As String
	Private mstrActionPriority As String
	Private mdatActionTargetDate As DateTime
	Private mdatActionActualDate As DateTime
	Private mdatRecordRetrievedDate As DateTime
	Private mdatActionModifiedDate As DateTime
	Private mintActionModifiedBy As Integer
	''' <summary>
	''' The deleted, added and modified flags are only stored here and are exposed through their
	''' properties, with no other use inside this class.
	''' </summary>
	Private mbActionDeleted As Boolean
	Private mbActionAdded As Boolean
	Private mbActionModified As Boolean

	Public Property ActionDeleted() As Boolean
		Get
			Return mbActionDeleted
		End Get
		Set(ByVal Value As Boolean)
			mbActionDeleted = Value
		End Set
	End Property

	Public Property ActionAdded() As Boolean
		Get
			Return mbActionAdded
		End Get
		Set(ByVal Value As Boolean)
			mbActionAdded = Value
		End Set
	End Property
	Public Property ActionModified() As Boolean
		Get
			Return mbActionModified
		End Get
		Set(ByVal Value As Boolean)
			mbActionModified = Value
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
	Public Property ActionId() As Integer
		Get
			Return mintActionId
		End Get
		Set(ByVal Value As Integer)
			mintActionId = Value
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
	Public Property ActionCode() As String
		Get
			Return mstrActionCode
		End Get
		Set(ByVal Value As String)
			mstrActionCode = Value
		End Set
	End Property
	Public Property ActionDetails() As String
		Get
			Return mstrActionDetails
		End Get
		Set(ByVal Value As String)
			mstrActionDetails = Value
		End Set
	End Property
	Public Property ActionPriority() As String
		Get
			Return mstrActionPriority
		End Get
		Set(ByVal Value As String)
			mstrActionPriority = Value
		End Set
	End Property
	Public Property ActionStatus() As String
		Get
			Return mstrActionStatus
		End Get
		Set(ByVal Value As String)
			mstrActionStatus = Value
		End Set
	End Property
	Public Property ActionOwner() As Integer
		Get
			Return mintActionOwner
		End Get
		Set(ByVal Value As Integer)
			mintActionOwner = Value
		End Set
	End Property
	Public Property ActionDate() As DateTime
		Get
			Return mdatActionDate
		End Get
		Set(ByVal Value As DateTime)
			mdatActionDate = Value
		End Set
	End Property
	Public Property ActionTargetDate() As DateTime
		Get
			Return mdatActionTargetDate
		End Get
		Set(ByVal Value As DateTime)
			mdatActionTargetDate = Value
		End Set
	End Property
	Public Property ActionActualDate() As DateTime
		Get
			Return mdatActionActualDate
		End Get
		Set(ByVal Value As DateTime)
			mdatActionActualDate = Value
		End Set
	End Property
	Public Property RecordRetrievedDate() As DateTime
		Get
			Return mdatRecordRetrievedDate
		End Get
		Set(ByVal Value As DateTime)
			mdatRecordRetrievedDate = Value
		End Set
	End Property
	Public Property ActionModifiedDate() As DateTime
		Get
			Return mdatActionModifiedDate
		End Get
		Set(ByVal Value As DateTime)
			mdatActionModifiedDate = Value
		End Set
	End Property
	Public Property ActionModifiedBy() As Integer
		Get
			Return mintActionModifiedBy
		End Get
		Set(ByVal Value As Integer)
			mintActionModifiedBy = Value
		End Set
	End Property
End Class
