' Stand-in for the host object library's spatial references: ISpatialReference objects identified by EPSG code,
' the SpatialReferenceEnvironment factory, and the projection used by IGeometry.Project.
Namespace ESRI.ArcGIS.Geometry

    Public MustInherit Class SpatialReferenceCore
        Implements ISpatialReference

        Friend m_Code As Integer
        Friend m_Name As String = ""

        Public Property Name As String Implements ISpatialReference.Name
            Get
                Return m_Name
            End Get
            Set(value As String)
                m_Name = value
            End Set
        End Property

        Public ReadOnly Property FactoryCode As Integer Implements ISpatialReference.FactoryCode
            Get
                Return m_Code
            End Get
        End Property

    End Class

    Public Class ProjectedCoordinateSystem
        Inherits SpatialReferenceCore
        Implements IProjectedCoordinateSystem
    End Class

    Public Class GeographicCoordinateSystem
        Inherits SpatialReferenceCore
        Implements IGeographicCoordinateSystem
    End Class

    Public Class UnknownCoordinateSystem
        Inherits SpatialReferenceCore
        Implements IUnknownCoordinateSystem
    End Class

    Public Class SpatialReferenceEnvironment
        Implements ISpatialReferenceFactory3

        Public Function CreateProjectedCoordinateSystem(pcsType As Integer) As IProjectedCoordinateSystem Implements ISpatialReferenceFactory.CreateProjectedCoordinateSystem
            Return New ProjectedCoordinateSystem With {.m_Code = pcsType, .m_Name = SpatialReferenceMath.SrName(pcsType)}
        End Function

        Public Function CreateGeographicCoordinateSystem(gcsType As Integer) As IGeographicCoordinateSystem Implements ISpatialReferenceFactory.CreateGeographicCoordinateSystem
            Return New GeographicCoordinateSystem With {.m_Code = gcsType, .m_Name = SpatialReferenceMath.SrName(gcsType)}
        End Function

        ''' <summary>
        ''' Every code that SpatialReferenceMath.IsGeographic does not accept comes back as a
        ''' projected system, with no check that the code is known, whereas ArcObjects raises an
        ''' error for an unknown factory code.
        ''' </summary>
        Public Function CreateSpatialReference(srID As Integer) As ISpatialReference Implements ISpatialReferenceFactory2.CreateSpatialReference
            If SpatialReferenceMath.IsGeographic(srID) Then Return CreateGeographicCoordinateSystem(srID)
            Return CreateProjectedCoordinateSystem(srID)
        End Function

    End Class

    Public Class SpatialReferenceEnvironmentClass
        Inherits SpatialReferenceEnvironment
    End Class

End Namespace
