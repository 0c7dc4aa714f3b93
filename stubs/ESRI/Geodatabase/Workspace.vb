' Stand-in for the host's geodatabase workspace (IWorkspace, IFeatureWorkspace, ITransactions, IDataset) over one
' SQLite file (see Store.vb). ExecuteSQL runs the add-in's Jet SQL after the rewriting in JetSql.vb; transactions are
' SQLite transactions on the file's one connection.
Imports ESRI.ArcGIS.esriSystem

Namespace ESRI.ArcGIS.Geodatabase

    Friend Class GdbWorkspace
        Implements IWorkspace, IFeatureWorkspace, ITransactions, IDataset

        Friend ReadOnly Store As GdbStore
        Private ReadOnly m_path As String
        Private ReadOnly m_type As esriWorkspaceType

        Friend Sub New(store As GdbStore, pathName As String, type As esriWorkspaceType)
            Me.Store = store
            m_path = pathName
            m_type = type
        End Sub

        Public ReadOnly Property Type As esriWorkspaceType Implements IWorkspace.Type
            Get
                Return m_type
            End Get
        End Property

        Public ReadOnly Property PathName As String Implements IWorkspace.PathName
            Get
                Return m_path
            End Get
        End Property

        Public Sub ExecuteSQL(sqlStmt As String) Implements IWorkspace.ExecuteSQL
            Store.Execute(JetSql.TranslateStatement(sqlStmt))
        End Sub

        Friend Function OpenClass(name As String, wantFeatureClass As Boolean) As GdbTable
            Dim t As String = Store.ResolveTable(name)
            If t Is Nothing Then
                Throw New Runtime.InteropServices.COMException("Cannot open the table: " & name & " (not found in " & m_path & ")", &H80040351)
            End If
            Dim tbl As GdbTable = GdbTable.Create(Store, Me, t)
            If wantFeatureClass AndAlso Not tbl.IsFeatureClass Then
                Throw New Runtime.InteropServices.COMException("The table " & name & " is not a feature class (no SHAPE column).", &H80040351)
            End If
            Return tbl
        End Function

        Public Function OpenFeatureClass(Name As String) As IFeatureClass Implements IFeatureWorkspace.OpenFeatureClass
            Return OpenClass(Name, True)
        End Function

        Public Function OpenTable(Name As String) As ITable Implements IFeatureWorkspace.OpenTable
            Return OpenClass(Name, False)
        End Function

        ' ---- ITransactions ----

        Public Sub StartTransaction() Implements ITransactions.StartTransaction
            If Store.InTransaction Then Return
            Store.Execute("BEGIN")
            Store.InTransaction = True
        End Sub

        Public Sub CommitTransaction() Implements ITransactions.CommitTransaction
            If Not Store.InTransaction Then Return
            Store.Execute("COMMIT")
            Store.InTransaction = False
        End Sub

        Public Sub AbortTransaction() Implements ITransactions.AbortTransaction
            If Not Store.InTransaction Then Return
            Store.Execute("ROLLBACK")
            Store.InTransaction = False
        End Sub

        Public ReadOnly Property InTransaction As Boolean Implements ITransactions.InTransaction
            Get
                Return Store.InTransaction
            End Get
        End Property

        ' ---- IDataset ----

        Public ReadOnly Property Name As String Implements IDataset.Name
            Get
                Return IO.Path.GetFileName(m_path.TrimEnd("/"c))
            End Get
        End Property

        Public ReadOnly Property BrowseName As String Implements IDataset.BrowseName
            Get
                Return Name
            End Get
        End Property

        Public ReadOnly Property FullName As IName Implements IDataset.FullName
            Get
                Return New GdbWorkspaceName(Me)
            End Get
        End Property

        Public ReadOnly Property Workspace As IWorkspace Implements IDataset.Workspace
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property DatasetType As esriDatasetType Implements IDataset.Type
            Get
                Return esriDatasetType.esriDTTable
            End Get
        End Property

        ''' <summary>Opens the geodatabase at a .mdb file path or a .gdb folder path.</summary>
        Friend Shared Function OpenPath(location As String) As GdbWorkspace
            Dim resolved As String = GdbPath.Resolve(location)
            Dim file As String = GdbPath.DatabaseFile(resolved)
            Return New GdbWorkspace(GdbStore.Open(file), resolved, esriWorkspaceType.esriLocalDatabaseWorkspace)
        End Function

        ''' <summary>Opens a class by its full path, such as "...\geo.mdb\GEO\Parcelas".</summary>
        Friend Shared Function OpenClassPath(fullPath As String, wantFeatureClass As Boolean) As GdbTable
            Dim gdb As String = Nothing, inner As String = Nothing
            If Not GdbPath.SplitDatasetPath(fullPath, gdb, inner) OrElse inner = "" Then
                Throw New Runtime.InteropServices.COMException("Not a geodatabase class path: " & fullPath, &H80040351)
            End If
            Return OpenPath(gdb).OpenClass(inner, wantFeatureClass)
        End Function
    End Class

    Friend Class GdbWorkspaceName
        Implements IName

        Private ReadOnly m_ws As GdbWorkspace

        Friend Sub New(ws As GdbWorkspace)
            m_ws = ws
        End Sub

        Public Function Open() As Object Implements IName.Open
            Return m_ws
        End Function
    End Class

    ''' <summary>A set of selected rows of one table (ISelectionSet), kept as OBJECTIDs. The map layers' selection
    ''' (IFeatureSelection.SelectionSet) hands one of these out.</summary>
    Friend Class GdbSelectionSet
        Implements ISelectionSet

        Friend ReadOnly Table As GdbTable
        Friend ReadOnly OIDs As New SortedSet(Of Integer)

        Friend Sub New(table As ITable)
            Me.Table = CType(table, GdbTable)
        End Sub

        Public ReadOnly Property Count As Integer Implements ISelectionSet.Count
            Get
                Return OIDs.Count
            End Get
        End Property

        Public ReadOnly Property Target As ITable Implements ISelectionSet.Target
            Get
                Return Table
            End Get
        End Property

        Public ReadOnly Property IDs As IEnumIDs Implements ISelectionSet.IDs
            Get
                Return New GdbEnumIDs(OIDs.ToList())
            End Get
        End Property

        Public Sub Add(OID As Integer) Implements ISelectionSet.Add
            OIDs.Add(OID)
        End Sub

        Friend Sub Clear()
            OIDs.Clear()
        End Sub

        ''' <summary>
        ''' Search ignores the Recycling argument and always builds the cursor in Search mode. In
        ''' ArcObjects, a recycling cursor instead hands back one reused row object on each NextRow
        ''' call.
        ''' </summary>
        Public Sub Search(QueryFilter As IQueryFilter, Recycling As Boolean, ByRef Cursor As ICursor) Implements ISelectionSet.Search
            Cursor = New GdbCursor(Table, Table.Select_(QueryFilter, OIDs), GdbCursor.CursorMode.Search)
        End Sub
    End Class

    Friend Class GdbEnumIDs
        Implements IEnumIDs

        Private ReadOnly m_ids As List(Of Integer)
        Private m_pos As Integer

        Friend Sub New(ids As List(Of Integer))
            m_ids = ids
        End Sub

        Public Function [Next]() As Integer Implements IEnumIDs.Next
            If m_pos >= m_ids.Count Then Return -1
            m_pos += 1
            Return m_ids(m_pos - 1)
        End Function

        Public Sub Reset() Implements IEnumIDs.Reset
            m_pos = 0
        End Sub
    End Class

End Namespace
