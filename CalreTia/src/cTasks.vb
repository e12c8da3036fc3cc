' Maps rows of the tskTaskList table to Task objects and writes them back. Task loads one row by
' id into private fields, saves them with Update and removes a row with Delete. oTasks loads
' several rows into a Collection keyed by task id, and saves a collection of tasks whose
' TaskAdded, TaskModified and TaskDeleted flags decide what happens to each. Every write fills a
' DataSet through an OleDb or SqlClient adapter chosen by SETTINGS.IsAccessDb, edits its rows,
' then sends the changes with the adapter's Update. Missing numbers load as 0 and missing dates as
' Date.MinValue, which is written back as DBNull.
Option Strict Off
Option Explicit On
Imports System.data.OleDb
Imports system.data.SqlClient
Public Class Task

   ''' <summary>
   ''' Key of the row in tskTaskList; Retrieve, Update and the queries all select by it.
   ''' </summary>
   Private mintTaskId As Integer
   Private mintPersonId As Integer
   Private mstrAssociatedType As String
   Private mintAssociatedID As Integer
   Private mstrTableType As String
   Private mintTableItemID As Integer
   Private mintChildTableItemID As Integer
   ''' <summary>
   ''' Date.MinValue in any of the date fields means no date: Retrieve sets it for text that is not
   ''' a date, and Update writes it as DBNull.
   ''' </summary>
   Private mdatAssignedDate As Date
   Private mdatTargetDate As Date
   Private mdatCompletedDate As Date
   Private mintAssignedBy As Integer
   ''' <summary>
   ''' Both mbTaskCompleted and mintStatus are loaded from the tskTaskCompleted column, but only
   ''' mintStatus is written back to it.
   ''' </summary>
   Private mbTaskCompleted As Boolean
   Private mintStatus As Integer
   Private mstrTaskPriority As String
   Private mstrTaskDetails As String
   Private mintTaskType As Integer
   Private mdatTaskModifiedDate As Date
   Private mintTaskModifiedBy As Integer
   ''' <summary>
   ''' Change flags read by the Update methods. TaskAdded puts a new row into the table,
   ''' TaskModified lets an existing row be found and written, and TaskDeleted is acted on only by
   ''' oTasks.Update.
   ''' </summary>
   Private mbTaskDeleted As Boolean
   Private mbTaskAdded As Boolean
   Private mbTaskModified As Boolean

   Public Property TaskDeleted() As Boolean
      Get
         TaskDeleted = mbTaskDeleted
      End Get
      Set(Value As Boolean)
         mbTaskDeleted = Value
      End Set
   End Property

   Public Property TaskAdded() As Boolean
      Get
         TaskAdded = mbTaskAdded
      End Get
      Set(Value As Boolean)
         mbTaskAdded = Value
      End Set
   End Property

   Public Property TaskModified() As Boolean
      Get
         TaskModified = mbTaskModified
      End Get
      Set(Value As Boolean)
         mbTaskModified = Value
      End Set
   End Property

   Public Property TaskId() As Integer
      Get
         TaskId = mintTaskId
      End Get
      Set(Value As Integer)
         mintTaskId = Value
      End Set
   End Property

   Public Property PersonId() As Integer
      Get
         PersonId = mintPersonId
      End Get
      Set(Value As Integer)
         mintPersonId = Value
      End Set
   End Property

   Public Property AssociatedType() As String
      Get
         AssociatedType = mstrAssociatedType
      End Get
      Set(Value As String)
         mstrAssociatedType = Value
      End Set
   End Property

   Public Property AssociatedID() As Integer
      Get
         AssociatedID = mintAssociatedID
      End Get
      Set(Value As Integer)
         mintAssociatedID = Value
      End Set
   End Property

   Public Property TableType() As String
      Get
         TableType = mstrTableType
      End Get
      Set(Value As String)
         mstrTableType = Value
      End Set
   End Property

   Public Property TableItemID() As Integer
      Get
         TableItemID = mintTableItemID
      End Get
      Set(Value As Integer)
         mintTableItemID = Value
      End Set
   End Property

   Public Property ChildTableItemID() As Integer
      Get
         ChildTableItemID = mintChildTableItemID
      End Get
      Set(Value As Integer)
         mintChildTableItemID = Value
      End Set
   End Property

   Public Property TaskDetails() As String
      Get
         TaskDetails = mstrTaskDetails
      End Get
      Set(Value As String)
         mstrTaskDetails = Value
      End Set
   End Property

   Public Property AssignedBy() As Integer
      Get
         AssignedBy = mintAssignedBy
      End Get
      Set(Value As Integer)
         mintAssignedBy = Value
      End Set
   End Property

   ''' <summary>
   ''' Set only by loading. Neither Update method writes this flag, so change TaskStatus to change
   ''' the stored column.
   ''' </summary>
   Public Property TaskCompleted() As Boolean
      Get
         TaskCompleted = mbTaskCompleted
      End Get
      Set(Value As Boolean)
         mbTaskCompleted = Value
      End Set
   End Property

   Public Property TaskStatus() As Integer
      Get
         TaskStatus = mintStatus
      End Get
      Set(Value As Integer)
         mintStatus = Value
      End Set
   End Property

   Public Property TaskPriority() As String
      Get
         TaskPriority = mstrTaskPriority
      End Get
      Set(Value As String)
         mstrTaskPriority = Value
      End Set
   End Property

   Public Property TaskType() As Integer
      Get
         TaskType = mintTaskType
      End Get
      Set(Value As Integer)
         mintTaskType = Value
      End Set
   End Property

   Public Property AssignedDate() As Date
      Get
         AssignedDate = mdatAssignedDate
      End Get
      Set(Value As Date)
         mdatAssignedDate = Value
      End Set
   End Property

   Public Property TargetDate() As Date
      Get
         TargetDate = mdatTargetDate
      End Get
      Set(Value As Date)
         mdatTargetDate = Value
      End Set
   End Property

   Public Property CompletedDate() As Date
      Get
         CompletedDate = mdatCompletedDate
      End Get
      Set(Value As Date)
         mdatCompletedDate = Value
      End Set
   End Property

   ''' <summary>
   ''' Both Update methods ignore this value and stamp the row with SETTINGS.ServerDateTime instead.
   ''' </summary>
   Public Property TaskModifiedDate() As Date
      Get
         TaskModifiedDate = mdatTaskModifiedDate
      End Get
      Set(Value As Date)
         mdatTaskModifiedDate = Value
      End Set
   End Property

   ''' <summary>
   ''' Written unchanged to tskTaskModifiedBy by both Update methods, so callers set it before
   ''' saving.
   ''' </summary>
   Public Property TaskModifiedBy() As Integer
      Get
         TaskModifiedBy = mintTaskModifiedBy
      End Get
      Set(Value As Integer)
         mintTaskModifiedBy = Value
      End Set
   End Property

   ''' <summary>
   ''' Loads the row whose tskTaskId equals intRefNumber into the fields and returns True. It
   ''' returns False when intRefNumber is 0, when no row matches, or when any step raises; in the
   ''' last case ExceptionHandler is also called. When no row is found, the fields keep their
   ''' previous values.
   ''' </summary>
   Public Function Retrieve(ByVal intRefNumber As Integer) As Boolean
      Dim rstWelleRioV4 As DataSet = New DataSet
      Dim xrowWelleRio As DataRow

      On Error GoTo ErrLabel

      Retrieve = False

      If intRefNumber = 0 Then Exit Function
      Dim Sql As String

      ' The id is an Integer, so concatenating it puts a plain number into the WHERE clause.
      Sql = "SELECT * FROM tskTaskList  " & _
            "WHERE tskTaskId = " & intRefNumber

      RetrieveDataSet(rstWelleRioV4, Sql, "")
      With rstWelleRioV4
         If .Tables.Count > 0 Then
            If .Tables(0).Rows.Count > 0 Then
               xrowWelleRio = .Tables(0).Rows(0)
               Me.mintTaskId = intRefNumber
               mstrTaskDetails = Trim(xrowWelleRio("tskTaskDetails").ToString)
               ' Each numeric column is read as text and checked with IsNumeric. Option Strict Off
               ' lets the text be converted to Integer on assignment, so a null column, whose text
               ' is empty, becomes 0. IIf evaluates both branches, which cannot fail here because
               ' ToString on DBNull gives empty text.
               mintPersonId = IIf(IsNumeric(xrowWelleRio("tskPersonId").ToString) = True, xrowWelleRio("tskPersonId").ToString, 0)
               mstrAssociatedType = xrowWelleRio("tskAssociatedType").ToString
               mintAssociatedID = IIf(IsNumeric(xrowWelleRio("tskAssociatedId").ToString) = True, xrowWelleRio("tskAssociatedId").ToString, 0)
               mstrTableType = xrowWelleRio("tskTableType").ToString
               mintTableItemID = IIf(IsNumeric(xrowWelleRio("tskTableItemId").ToString) = True, xrowWelleRio("tskTableItemId").ToString, 0)
               mintChildTableItemID = IIf(IsNumeric(xrowWelleRio("tskChildTableItemId").ToString) = True, xrowWelleRio("tskChildTableItemId").ToString, 0)
               ' Dates follow the same pattern. Text that IsDate accepts is converted, and
               ' anything else, including a null column, becomes Date.MinValue, which Update turns
               ' back into DBNull.
               mdatTargetDate = IIf(IsDate(xrowWelleRio("tskTargetDate").ToString) = True, xrowWelleRio("tskTargetDate").ToString, Date.MinValue)
               mdatAssignedDate = IIf(IsDate(xrowWelleRio("tskAssignedDate").ToString) = True, xrowWelleRio("tskAssignedDate").ToString, Date.MinValue)
               mdatCompletedDate = IIf(IsDate(xrowWelleRio("tskCompletedDate").ToString) = True, xrowWelleRio("tskCompletedDate").ToString, Date.MinValue)
               mstrTaskPriority = xrowWelleRio("tskTaskPriority").ToString
               mintAssignedBy = IIf(IsNumeric(xrowWelleRio("tskAssignedBy").ToString) = True, xrowWelleRio("tskAssignedBy").ToString, 0)
               mintTaskType = IIf(IsNumeric(xrowWelleRio("tskTaskType").ToString) = True, xrowWelleRio("tskTaskType").ToString, 0)
               ' The completed flag is True only for the exact text "1". The same column also
               ' feeds mintStatus, so a stored 2 gives TaskCompleted False and TaskStatus 2.
               mbTaskCompleted = IIf(xrowWelleRio("tskTaskCompleted").ToString = "1", True, False)
               mintStatus = IIf(IsNumeric(xrowWelleRio("tskTaskCompleted").ToString) = True, xrowWelleRio("tskTaskCompleted").ToString, 0)
               mdatTaskModifiedDate = IIf(IsDate(xrowWelleRio("tskTaskModifiedDate").ToString) = True, xrowWelleRio("tskTaskModifiedDate").ToString, Date.MinValue)
               mintTaskModifiedBy = IIf(IsNumeric(xrowWelleRio("tskTaskModifiedBy").ToString) = True, xrowWelleRio("tskTaskModifiedBy").ToString, 0)
               Retrieve = True
            End If
         End If
      End With
      rstWelleRioV4.Dispose()
      rstWelleRioV4 = Nothing

      Exit Function

ErrLabel:

      Retrieve = False
      ExceptionHandler()

   End Function

   ''' <summary>
   ''' Writes the fields to tskTaskList and returns True once the adapter has sent its changes. With
   ''' bNewItem the row is new, and it reaches the table only when TaskAdded is also set. Otherwise
   ''' the row with the current TaskId is written only when TaskModified is set and the row exists.
   ''' When nothing is changed the method still returns True, and any raised error returns False
   ''' without calling ExceptionHandler.
   ''' </summary>
   Public Function Update(Optional ByVal bNewItem As Boolean = False) As Boolean

      Dim rstWelleRioV4 As DataSet = New DataSet
      Dim cnWelleRioV4 As OleDbConnection
      Dim cnWelleRioSql As SqlConnection
      Dim rstWelleRio As OleDbDataAdapter
      Dim rstWelleRioSql As SqlDataAdapter
      Dim xrowWelleRio As DataRow
      Dim cbWelleRio As OleDbCommandBuilder
      Dim cbWelleRioSql As SqlCommandBuilder

      On Error GoTo ErrLabel

      Dim plngId As Integer
      Dim strSQL As String
      Dim pblnFind As Boolean
      Dim bSuccess As Boolean = False

      ' The modified stamp written below is read from SETTINGS.ServerDateTime, so this refresh has
      ' to come before it.
      RetrieveCurrentServerDateTime()

      plngId = Me.mintTaskId

      If bNewItem = True Then
         ' WHERE 1=0 returns no rows but still gives the table's columns, so NewRow below has the
         ' right schema and the command builder can build the INSERT.
         strSQL = "SELECT * FROM tskTaskList WHERE 1=0"
      Else
         strSQL = "SELECT * FROM tskTaskList WHERE tskTaskId = " & plngId
      End If

      ' The command builder is never used by name, but once attached to the adapter it supplies
      ' the INSERT, UPDATE and DELETE commands that the adapter's Update needs. Fill opens and
      ' closes the connection by itself.
      If SETTINGS.IsAccessDb Then
         cnWelleRioV4 = New OleDbConnection(SETTINGS.DbConnStr)
         rstWelleRio = New OleDbDataAdapter(strSQL, cnWelleRioV4)
         cbWelleRio = New OleDbCommandBuilder(rstWelleRio)
         rstWelleRio.Fill(rstWelleRioV4)
      Else
         cnWelleRioSql = New SqlConnection(SETTINGS.DbConnStr)
         rstWelleRioSql = New SqlDataAdapter(strSQL, cnWelleRioSql)
         cbWelleRioSql = New SqlCommandBuilder(rstWelleRioSql)
         rstWelleRioSql.Fill(rstWelleRioV4)
      End If

      With rstWelleRioV4
         If .Tables.Count > 0 Then
            pblnFind = False

            If bNewItem Then
               xrowWelleRio = .Tables(0).NewRow()
               pblnFind = True
            Else
               If mbTaskModified Then
                  For Each xrowWelleRio In .Tables(0).Rows
                     ' The SELECT already filtered by id, so this loop only confirms that the row
                     ' exists. With no row, pblnFind stays False and nothing is written.
                     If xrowWelleRio.Item("tskTaskId") = plngId Then
                        pblnFind = True
                        Exit For
                     End If
                  Next
               End If
            End If

            If pblnFind Then
               ' On Access an empty details string is replaced by one space, and the field itself
               ' keeps the space after the save.
               If SETTINGS.IsAccessDb And Me.mstrTaskDetails = "" Then
                  Me.mstrTaskDetails = Space(1)
               End If
               xrowWelleRio.Item("tskTaskDetails") = Me.mstrTaskDetails
               xrowWelleRio.Item("tskPersonId") = Me.mintPersonId
               xrowWelleRio.Item("tskAssociatedType") = Me.mstrAssociatedType
               xrowWelleRio.Item("tskAssociatedId") = Me.mintAssociatedID
               xrowWelleRio.Item("tskTableType") = Me.mstrTableType
               xrowWelleRio.Item("tskTableItemId") = Me.mintTableItemID
               xrowWelleRio.Item("tskChildTableItemId") = Me.mintChildTableItemID
               ' Date.MinValue goes out as DBNull, which reverses the mapping in Retrieve. For
               ' example, a task loaded with a null target date saves it as null again.
               xrowWelleRio.Item("tskTargetDate") = IIf(Me.mdatTargetDate = Date.MinValue, DBNull.Value, Me.mdatTargetDate)
               xrowWelleRio.Item("tskAssignedDate") = IIf(Me.mdatAssignedDate = Date.MinValue, DBNull.Value, Me.mdatAssignedDate)
               xrowWelleRio.Item("tskCompletedDate") = IIf(Me.mdatCompletedDate = Date.MinValue, DBNull.Value, Me.mdatCompletedDate)
               xrowWelleRio.Item("tskTaskPriority") = Me.mstrTaskPriority
               xrowWelleRio.Item("tskAssignedBy") = Me.mintAssignedBy
               xrowWelleRio.Item("tskTaskType") = Me.mintTaskType
               ' The column receives mintStatus, not mbTaskCompleted, so TaskStatus decides what
               ' is stored.
               xrowWelleRio.Item("tskTaskCompleted") = Me.mintStatus
               xrowWelleRio.Item("tskTaskModifiedDate") = SETTINGS.ServerDateTime
               xrowWelleRio.Item("tskTaskModifiedBy") = Me.mintTaskModifiedBy
               ' For an existing row the edits above are already in the table. A new row has to be
               ' added, and it is added only when TaskAdded is set; otherwise it is dropped and
               ' nothing is inserted.
               If mbTaskAdded = True Then
                  rstWelleRioV4.Tables(0).Rows.Add(xrowWelleRio)
               End If
            End If

            ' The adapter's Update sends every pending change in the table in one call, and an
            ' error here jumps to ErrLabel.
            If SETTINGS.IsAccessDb Then
               rstWelleRio.Update(rstWelleRioV4)
               cnWelleRioV4.Close()
               rstWelleRio.Dispose()
               rstWelleRio = Nothing
            Else
               rstWelleRioSql.Update(rstWelleRioV4)
               cnWelleRioSql.Close()
               rstWelleRioSql.Dispose()
               rstWelleRioSql = Nothing
            End If

            Return True
         End If
      End With

      ' Reached only when Fill produced no table.
      Return bSuccess

ErrLabel:

      Return False

   End Function

   ''' <summary>
   ''' Removes the row whose tskTaskId equals intTaskID by marking it deleted and letting the
   ''' adapter issue the DELETE. It returns True whenever the table was loaded, even if no row
   ''' matched, so an id of 0 deletes nothing and still returns True. Errors return False, and the
   ''' instance's own fields are neither used nor changed.
   ''' </summary>
   Public Function Delete(ByVal intTaskID As Integer) As Boolean

      Dim rstWelleRioV4 As DataSet = New DataSet
      Dim cnWelleRioV4 As OleDbConnection
      Dim cnWelleRioSql As SqlConnection
      Dim rstWelleRio As OleDbDataAdapter
      Dim rstWelleRioSql As SqlDataAdapter
      Dim cbWelleRio As OleDbCommandBuilder
      Dim cbWelleRioSql As SqlCommandBuilder

      On Error GoTo ErrLabel

      Delete = False

      Dim Sql As String
      Dim yrowWelleRio As DataRow
      Sql = "SELECT * FROM tskTaskList WHERE tskTaskId = " & intTaskID

      If SETTINGS.IsAccessDb Then
         cnWelleRioV4 = New OleDbConnection(SETTINGS.DbConnStr)
         rstWelleRio = New OleDbDataAdapter(Sql, cnWelleRioV4)
         cbWelleRio = New OleDbCommandBuilder(rstWelleRio)
         rstWelleRio.Fill(rstWelleRioV4)
      Else
         cnWelleRioSql = New SqlConnection(SETTINGS.DbConnStr)
         rstWelleRioSql = New SqlDataAdapter(Sql, cnWelleRioSql)
         cbWelleRioSql = New SqlCommandBuilder(rstWelleRioSql)
         rstWelleRioSql.Fill(rstWelleRioV4)
      End If
      With rstWelleRioV4
         If .Tables.Count > 0 Then
            If .Tables(0).Rows.Count > 0 Then
               yrowWelleRio = .Tables(0).Rows(0)
               ' Delete only marks the row; the database changes when the adapter's Update runs
               ' below.
               yrowWelleRio.Delete()
            End If

            If SETTINGS.IsAccessDb Then
               rstWelleRio.Update(rstWelleRioV4)
               cnWelleRioV4.Close()
               rstWelleRio.Dispose()
               rstWelleRio = Nothing
            Else
               rstWelleRioSql.Update(rstWelleRioV4)
               cnWelleRioSql.Close()
               rstWelleRioSql.Dispose()
               rstWelleRioSql = Nothing
            End If
            Delete = True
         End If
      End With

      Exit Function

ErrLabel:

      Delete = False

   End Function

End Class
''' <summary>
''' Loads lists of Task objects and saves batches of them.
''' </summary>
Public Class oTasks
   ''' <summary>
   ''' Holds the result of the last RetrieveRelated call. That method replaces it with a new
   ''' Collection each time, so a collection returned earlier keeps its contents.
   ''' </summary>
   Dim mcol As New Collection

   Public Sub New()
      mcol = New Collection
   End Sub

   ''' <summary>
   ''' Returns a Collection of Task objects keyed by the task id as text. With intPersonId 0 it
   ''' selects the one task with intTaskId; otherwise it selects all tasks of that person and
   ''' ignores intTaskId. Unless mbIncludeCompleted is True, rows whose tskTaskCompleted is "1" are
   ''' left out, and rows come with the latest target date first. On any error the function returns
   ''' Nothing.
   ''' </summary>
   Public Function RetrieveRelated(ByVal intTaskId As Integer, _
                                   Optional ByVal intPersonId As Integer = 0, _
                                   Optional mbIncludeCompleted As Boolean = False, _
                                   Optional ByVal SQLWhereClause As String = "") As Collection

      Dim rstWelleRioV4 As DataSet = New DataSet

      Dim xrowWelleRio As DataRow
      Dim objTask As Task

      On Error GoTo ErrLabel

      mcol = Nothing
      mcol = New Collection

      Dim strSQL As String

      If intPersonId = 0 Then
         strSQL = "SELECT *" & _
            " FROM tskTaskList" & _
            " WHERE tskTaskId = " & intTaskId
      Else
         strSQL = "SELECT *" & _
            " FROM tskTaskList" & _
            " WHERE tskPersonId = " & intPersonId
      End If

      ' With intPersonId 7 and the default flags, the query becomes SELECT * FROM tskTaskList
      ' WHERE tskPersonId = 7 AND tskTaskCompleted <> '1' ORDER BY tskTargetDate DESC.
      If mbIncludeCompleted = False Then
         strSQL = strSQL & " AND tskTaskCompleted <> '1'"
      End If

      strSQL = strSQL & " ORDER BY tskTargetDate DESC"

      RetrieveDataSet(rstWelleRioV4, strSQL, "")

      With rstWelleRioV4
         If .Tables.Count > 0 Then
            For Each xrowWelleRio In .Tables(0).Rows
               objTask = New Task
               ' TaskId and PersonId are converted without an IsNumeric check, so a null in either
               ' raises, and the function returns Nothing instead of a partial collection.
               objTask.TaskId = xrowWelleRio.Item("tskTaskId")
               objTask.PersonId = xrowWelleRio.Item("tskPersonId")
               objTask.AssociatedType = Trim(xrowWelleRio.Item("tskAssociatedType").ToString)
               objTask.AssociatedID = IIf(IsNumeric(xrowWelleRio.Item("tskAssociatedId").ToString) = True, _
                                          xrowWelleRio.Item("tskAssociatedId").ToString, 0)

               objTask.TableType = Trim(xrowWelleRio.Item("tskTableType").ToString)
               objTask.TableItemID = IIf(IsNumeric(xrowWelleRio.Item("tskTableItemId").ToString) = True, _
                                         xrowWelleRio.Item("tskTableItemId").ToString, 0)
               objTask.ChildTableItemID = IIf(IsNumeric(xrowWelleRio.Item("tskChildTableItemId").ToString) = True, _
                                              xrowWelleRio.Item("tskChildTableItemId").ToString, 0)
               objTask.TargetDate = IIf(IsDate(xrowWelleRio.Item("tskTargetDate").ToString) = True, _
                                        xrowWelleRio.Item("tskTargetDate").ToString, Date.MinValue)
               objTask.AssignedDate = IIf(IsDate(xrowWelleRio.Item("tskAssignedDate").ToString) = True, _
                                          xrowWelleRio.Item("tskAssignedDate").ToString, Date.MinValue)
               objTask.CompletedDate = IIf(IsDate(xrowWelleRio.Item("tskCompletedDate").ToString) = True, _
                                           xrowWelleRio.Item("tskCompletedDate").ToString, Date.MinValue)

               objTask.TaskDetails = xrowWelleRio.Item("tskTaskDetails").ToString
               objTask.TaskPriority = xrowWelleRio.Item("tskTaskPriority").ToString
               objTask.AssignedBy = IIf(IsNumeric(xrowWelleRio.Item("tskAssignedBy").ToString) = True, _
                                        xrowWelleRio.Item("tskAssignedBy").ToString, 0)

               objTask.TaskType = IIf(IsNumeric(xrowWelleRio.Item("tskTaskType").ToString) = True, _
                                      xrowWelleRio.Item("tskTaskType").ToString, 0)
               ' Here any text but "0" counts as completed, while Task.Retrieve counts only "1". A
               ' null column, whose text is empty, therefore reads as completed here but not
               ' there.
               objTask.TaskCompleted = IIf(xrowWelleRio.Item("tskTaskCompleted").ToString = "0", False, True)
               objTask.TaskStatus = IIf(IsNumeric(xrowWelleRio.Item("tskTaskCompleted").ToString) = True, _
                                        xrowWelleRio.Item("tskTaskCompleted").ToString, 0)
               objTask.TaskModifiedDate = IIf(IsDate(xrowWelleRio.Item("tskTaskModifiedDate").ToString) = True, _
                                              xrowWelleRio.Item("tskTaskModifiedDate").ToString, Date.MinValue)
               objTask.TaskModifiedBy = IIf(IsNumeric(xrowWelleRio.Item("tskTaskModifiedBy").ToString) = True, _
                                            xrowWelleRio.Item("tskTaskModifiedBy").ToString, 0)

               ' The key lets callers find a task by CStr of its id. A repeated key makes Add
               ' raise, which also ends in ErrLabel.
               mcol.Add(objTask, CStr(objTask.TaskId))

            Next
         End If
      End With
      rstWelleRioV4.Dispose()

      Return mcol

' Falling through to End Function returns Nothing, the default for a Collection result.
ErrLabel:

   End Function

   ''' <summary>
   ''' Applies the TaskDeleted, TaskAdded and TaskModified flags of each Task in Tasks to
   ''' tskTaskList in one adapter Update, then returns True. Any error, including a Tasks of
   ''' Nothing, returns False. Only the row for intTaskId is loaded, and none when bNewItem is set,
   ''' so deletions and edits reach only that row, while additions work in either case.
   ''' </summary>
   Public Function Update(Optional ByVal intTaskId As Integer = 0, _
                          Optional ByVal bNewItem As Boolean = False, _
                          Optional ByVal intPersonId As Integer = 0, _
                          Optional mbIncludeCompleted As Boolean = False, _
                          Optional Tasks As Collection = Nothing) As Boolean

      Dim rstWelleRioV4 As DataSet = New DataSet
      Dim cnWelleRioV4 As OleDbConnection
      Dim cnWelleRioSql As SqlConnection
      Dim rstWelleRio As OleDbDataAdapter
      Dim rstWelleRioSql As SqlDataAdapter
      Dim xrowWelleRio As DataRow
      Dim cbWelleRio As OleDbCommandBuilder
      Dim cbWelleRioSql As SqlCommandBuilder
      Dim objTask As New Task

      On Error GoTo ErrLabel

      Dim bSuccess As Boolean = False
      Dim strSQL As String
      Dim bSaveIt As Boolean

      ' Refreshed before the loop, because each written row gets SETTINGS.ServerDateTime as its
      ' modified stamp.
      RetrieveCurrentServerDateTime()

      If bNewItem Then
         ' Returns no rows, only the schema needed for NewRow and for the generated INSERT.
         strSQL = "SELECT * FROM tskTaskList WHERE 1=0 "
      Else
         strSQL = "SELECT * FROM tskTaskList WHERE tskTaskId = " & intTaskId
      End If

      If SETTINGS.IsAccessDb Then
         cnWelleRioV4 = New OleDbConnection(SETTINGS.DbConnStr)
         rstWelleRio = New OleDbDataAdapter(strSQL, cnWelleRioV4)
         cbWelleRio = New OleDbCommandBuilder(rstWelleRio)
         rstWelleRio.Fill(rstWelleRioV4)
      Else
         cnWelleRioSql = New SqlConnection(SETTINGS.DbConnStr)
         rstWelleRioSql = New SqlDataAdapter(strSQL, cnWelleRioSql)
         cbWelleRioSql = New SqlCommandBuilder(rstWelleRioSql)
         rstWelleRioSql.Fill(rstWelleRioV4)
      End If

      With rstWelleRioV4
         If .Tables.Count > 0 Then

            ' Tasks are handled in order, and deletion runs first. A task flagged both deleted and
            ' modified therefore finds its row already deleted and is not saved.
            For Each objTask In Tasks

               ' delete request pending for this object
               If objTask.TaskDeleted Then
                  For Each xrowWelleRio In .Tables(0).Rows
                     ' Reading Item on a row already marked Deleted raises, so such rows are
                     ' skipped. This also stops a second task with the same id from deleting the
                     ' row twice.
                     If xrowWelleRio.RowState <> DataRowState.Deleted Then
                        If xrowWelleRio.Item("tskTaskId") = objTask.TaskId Then
                           xrowWelleRio.Delete()
                           Exit For
                        End If
                     End If
                  Next
               End If

               bSaveIt = False

               If objTask.TaskAdded = True Then
                  ' Each added task gets a new row, whatever rows were loaded. The row is put into
                  ' the table below, after its columns are set.
                  xrowWelleRio = .Tables(0).NewRow
                  bSaveIt = True
               Else
                  ' A modified task is saved only if its row is among those loaded, which means
                  ' its id equals intTaskId.
                  If objTask.TaskModified Then
                     For Each xrowWelleRio In rstWelleRioV4.Tables(0).Rows
                        If xrowWelleRio.RowState <> DataRowState.Deleted Then
                           If xrowWelleRio.Item("tskTaskId") = objTask.TaskId Then
                              bSaveIt = True
                              Exit For
                           End If
                        End If
                     Next
                  End If
               End If

               If bSaveIt = True Then
                  ' As in Task.Update, an empty details string becomes one space on Access, and
                  ' the Task object keeps the change.
                  If SETTINGS.IsAccessDb And objTask.TaskDetails = "" Then
                     objTask.TaskDetails = Space(1)
                  End If

                  ' For an existing row only the details and the modified stamp are copied here.
                  ' A new row also gets the task's other properties below.
                  xrowWelleRio.Item("tskTaskDetails") = objTask.TaskDetails
                  xrowWelleRio.Item("tskTaskModifiedDate") = SETTINGS.ServerDateTime
                  xrowWelleRio.Item("tskTaskModifiedBy") = objTask.TaskModifiedBy

                  If objTask.TaskAdded = True Then
                     xrowWelleRio.Item("tskPersonId") = objTask.PersonId
                     xrowWelleRio.Item("tskAssociatedType") = objTask.AssociatedType
                     xrowWelleRio.Item("tskAssociatedId") = objTask.AssociatedID
                     xrowWelleRio.Item("tskTableType") = objTask.TableType
                     xrowWelleRio.Item("tskTableItemId") = objTask.TableItemID
                     xrowWelleRio.Item("tskChildTableItemId") = objTask.ChildTableItemID
                     xrowWelleRio.Item("tskTargetDate") = IIf(objTask.TargetDate = Date.MinValue, DBNull.Value, objTask.TargetDate)
                     xrowWelleRio.Item("tskAssignedDate") = IIf(objTask.AssignedDate = Date.MinValue, DBNull.Value, objTask.AssignedDate)
                     xrowWelleRio.Item("tskCompletedDate") = IIf(objTask.CompletedDate = Date.MinValue, DBNull.Value, objTask.CompletedDate)
                     xrowWelleRio.Item("tskTaskPriority") = objTask.TaskPriority
                     xrowWelleRio.Item("tskAssignedBy") = objTask.AssignedBy
                     xrowWelleRio.Item("tskTaskType") = objTask.TaskType
                     xrowWelleRio.Item("tskTaskCompleted") = objTask.TaskStatus
                     ' The row is added only after every column is set, so the generated INSERT
                     ' carries all the values.
                     rstWelleRioV4.Tables(0).Rows.Add(xrowWelleRio)
                  End If
               End If

            Next

            ' One adapter Update sends all the deletes, edits and inserts collected in the loop.
            If SETTINGS.IsAccessDb Then
               rstWelleRio.Update(rstWelleRioV4)
               cnWelleRioV4.Close()
               rstWelleRio.Dispose()
               rstWelleRio = Nothing
            Else
               rstWelleRioSql.Update(rstWelleRioV4)
               cnWelleRioSql.Close()
               rstWelleRioSql.Dispose()
               rstWelleRioSql = Nothing
            End If
            Return True

         End If
      End With

      ' Reached only when Fill produced no table.
      Return bSuccess

' An error jumps here, and the function ends with its default result, False.
ErrLabel:

   End Function

End Class
