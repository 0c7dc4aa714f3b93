' Stand-in for the host library's system types that the data side uses (ESRI.ArcGIS.esriSystem): name objects,
' the variant array that carries geoprocessing parameters, and the units enum of the route locator.
Namespace ESRI.ArcGIS.esriSystem

    Public Interface IName
        Function Open() As Object
    End Interface

    Public Interface IVariantArray
        ReadOnly Property Count As Integer
        ReadOnly Property Element(index As Integer) As Object
        Sub Add(element As Object)
        Sub RemoveAll()
    End Interface

    Public Class VarArray
        Implements IVariantArray

        Private ReadOnly m_items As New List(Of Object)

        Public ReadOnly Property Count As Integer Implements IVariantArray.Count
            Get
                Return m_items.Count
            End Get
        End Property

        Public ReadOnly Property Element(index As Integer) As Object Implements IVariantArray.Element
            Get
                Return m_items(index)
            End Get
        End Property

        Public Sub Add(element As Object) Implements IVariantArray.Add
            m_items.Add(element)
        End Sub

        Public Sub RemoveAll() Implements IVariantArray.RemoveAll
            m_items.Clear()
        End Sub
    End Class

    Public Class VarArrayClass
        Inherits VarArray
    End Class

End Namespace
