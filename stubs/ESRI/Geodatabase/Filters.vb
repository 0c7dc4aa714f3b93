' Stand-in for the host library's query filters (QueryFilter/QueryFilterClass, SpatialFilter/SpatialFilterClass).
' The where clause is Jet SQL, run as SQLite SQL after the rewriting in JetSql.vb. SubFields is kept but every
' column is still read (the rows' Fields always list the whole table).
Imports ESRI.ArcGIS.Geometry

Namespace ESRI.ArcGIS.Geodatabase

    Public Class QueryFilter
        Implements IQueryFilter

        Private m_where As String = ""
        Private m_subFields As String = "*"

        Public Property WhereClause As String Implements IQueryFilter.WhereClause
            Get
                Return m_where
            End Get
            Set(value As String)
                m_where = If(value, "")
            End Set
        End Property

        Public Property SubFields As String Implements IQueryFilter.SubFields
            Get
                Return m_subFields
            End Get
            Set(value As String)
                m_subFields = If(String.IsNullOrWhiteSpace(value), "*", value)
            End Set
        End Property
    End Class

    Public Class QueryFilterClass
        Inherits QueryFilter
    End Class

    Public Class SpatialFilter
        Inherits QueryFilter
        Implements ISpatialFilter

        Private m_geometry As IGeometry
        Private m_rel As esriSpatialRelEnum = esriSpatialRelEnum.esriSpatialRelIntersects

        Public Property Geometry As IGeometry Implements ISpatialFilter.Geometry
            Get
                Return m_geometry
            End Get
            Set(value As IGeometry)
                m_geometry = value
            End Set
        End Property

        Public Property SpatialRel As esriSpatialRelEnum Implements ISpatialFilter.SpatialRel
            Get
                Return m_rel
            End Get
            Set(value As esriSpatialRelEnum)
                m_rel = value
            End Set
        End Property
    End Class

    Public Class SpatialFilterClass
        Inherits SpatialFilter
    End Class

End Namespace
