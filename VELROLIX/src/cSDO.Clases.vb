' Declares the data classes passed around by the cSDO code: rows for publishing a ramal, material
' and DN ranges with a DLPPI value, pipe segments and the point records derived from them,
' contractor zones and recintos. Option Compare Text makes every string comparison in the file
' case-insensitive. SDODefaultsManager is the only class with logic. It reads TAB_SDO_Defaults
' once into a shared dictionary keyed by "tabla|campo" in lower case. The GetValor overloads then
' look values up in that dictionary without touching the geodatabase again.
Option Compare Text

Partial Public Class cSDO

#Region "SELECT*FROM...WHERE z.IDRamal=..."
#End Region

#Region "SELECT*FROM...e WHERE e.IDRamal=..."
#End Region

#Region "Publicaciones de Ramales"
#End Region

#Region "Publica Ejes"
#End Region

#Region "EstacionesPPI"
#End Region

#Region "TuberiasPPI"
#End Region

#Region "Papeleras"
#End Region

End Class

Public Class cSDO_Publica
    Public Property idRamal As Integer
    Public clave_obra As String
    Public Property Ramal As String
    Public Property Contratista As String
    Public Property movterrasPPI As Boolean
    Public Property colocaTuberiasPPI As Boolean
    Public Property lnodos As List(Of cNodos)
    Public Property hidrantes As Boolean
    Public Property estaciones As Boolean
    Public Property terciarias As Boolean
    Public Property publicar As String
    Public Property pki As Double
    Public Property pkf As Double
    Public Property hasFlagNode As Boolean
    Public Property maxPK As Double
    ''' <summary>
    ''' minPK is set to 0 explicitly; maxPK has no initializer, which for a Double also gives 0
    ''' until a caller assigns it.
    ''' </summary>
    Public Property minPK As Double = 0
End Class

#Region "Clase DENSIDAD PPIs"
''' <summary>
''' Each instance pairs a material with an inclusive-looking DNMin to DNMax integer range and a
''' DLPPI value, though no range check is made here.
''' </summary>
Public Class cSDO_DensidadPPIs

    Public Property Material As String
    Public Property DNMin As Integer
    Public Property DNMax As Integer
    Public Property DLPPI As Double
End Class
#End Region

#Region "TABLA TRAMOS DE TUBERIA"
Public Class cSdo_TramosTuberia
    Public Property IDRamal As Integer
    Public Property Ramal As String
    Public Property Ramal_explotacio As String
    Public Property clave_obra As String

    Public Property red As String
    Public Property pki As Double
    Public Property pkf As Double

    Public Property TubMaterial As String

    Public Property Tipus_tuberial As String
    ''' <summary>
    ''' DN is typed Object, so it accepts whatever the caller stores; code reading it must check the
    ''' runtime type before treating it as a number.
    ''' </summary>
    Public Property DN As Object
    Public Property pkCenter As Double

    Public Property eventGeo As ESRI.ArcGIS.Geometry.IGeometry


    Public Property publicar As String
    Public Property contratista As String
    Public Property projecte As String
    Public Property obra As String

    ''' <summary>
    ''' The list is created with each instance, so lErrors is never Nothing on a newly built segment
    ''' and callers can Add straight away.
    ''' </summary>
    Public Property lErrors As New List(Of String)
End Class
''' <summary>
''' Inherits every segment property and adds a single point Shape with its own pk, alongside the
''' inherited pki and pkf.
''' </summary>
Public Class cSdo_PPI_ColocaTubo
    Inherits cSdo_TramosTuberia
    Public Property Shape As ESRI.ArcGIS.Geometry.Point
    Public Property pk As Double

End Class
Public Class cSdo_PPI_MovTerras
    Inherits cSdo_TramosTuberia
    Public Property Shape As ESRI.ArcGIS.Geometry.Point
    Public Property pk As Double
End Class
''' <summary>
''' Holds one red and contratista pair; ToString gives a readable form such as "Red=A,
''' Contratista=B".
''' </summary>
Public Class cZonaContratista
    Public Property red As String
    Public Property Contratista As String

    Public Sub New(ByVal r As String, ByVal c As String)
        Me.red = r
        Me.Contratista = c
    End Sub
    Public Overrides Function ToString() As String
        Return String.Format("Red={0}, Contratista={1}", red, Contratista)
    End Function
End Class

#End Region

#Region "Defaults"
Public Class SDODefaultsManager

    ''' <summary>
    ''' Shared, so all instances and the shared GetValor calls read one dictionary. Keys are
    ''' lower-cased "tabla|campo" strings.
    ''' </summary>
    Private Shared _defaults As New System.Collections.Generic.Dictionary(Of String, String)

    ''' <summary>
    ''' Each new instance clears the shared dictionary and reloads it, refreshing the defaults for
    ''' every caller.
    ''' </summary>
    Public Sub New()
        _defaults.Clear()
        CargarDatos()
    End Sub
    ''' <summary>
    ''' Does not clear the dictionary itself. Calling it again without the constructor keeps the
    ''' existing values, because duplicate keys are skipped.
    ''' </summary>
    Public Shared Sub CargarDatos()


        Dim pCurDef As ESRI.ArcGIS.Geodatabase.ICursor = Nothing

        Try
            pCurDef = g_oGlobalsArcGis.getTabCursorFromGeodatabase2(g_oGlobals.sGeoPath, "TAB_SDO_Defaults", "", "") 'Carga los datos de la tabla
            Dim pRowDef As ESRI.ArcGIS.Geodatabase.IRow = pCurDef.NextRow


            'Bucle para meter los datos en el diccionario
            Do Until pRowDef Is Nothing
                Dim tabla As String = ""
                Dim campo As String = ""
                Dim valor As String = ""

                ' DBNull columns leave the variable as an empty string instead of failing on
                ' ToString.
                If Not (Convert.IsDBNull(pRowDef.Value(pRowDef.Fields.FindField("tabla_SDO")))) Then
                    tabla = pRowDef.Value(pRowDef.Fields.FindField("tabla_SDO")).ToString
                End If
                If Not (Convert.IsDBNull(pRowDef.Value(pRowDef.Fields.FindField("campo_SDO")))) Then
                    campo = pRowDef.Value(pRowDef.Fields.FindField("campo_SDO")).ToString
                End If
                If Not (Convert.IsDBNull(pRowDef.Value(pRowDef.Fields.FindField("valor")))) Then
                    valor = pRowDef.Value(pRowDef.Fields.FindField("valor")).ToString
                End If


                ' Rows missing tabla or campo are ignored, while an empty valor is still stored.
                ' For example, tabla "Ramales" and campo "Contratista" give the key
                ' "ramales|contratista".
                If (tabla <> "") AndAlso (campo <> "") Then
                    Dim key As String = String.Format("{0}|{1}", tabla, campo).ToLower
                    ' The first row for a key wins; without this check a repeated key would make
                    ' Add throw.
                    If Not _defaults.ContainsKey(key) Then
                        _defaults.Add(key, valor)
                    End If
                End If

                pRowDef = pCurDef.NextRow 'siguiente fila

            Loop

        Catch ex As Exception
            ' The error is shown rather than rethrown, so rows loaded before the failure remain in
            ' the dictionary.
            MessageBox.Show("Error al cargar TAB_SDO_Defaults: " & ex.Message, "SIGOPRAM")

        Finally
            ' Runs even after an exception, releasing the COM cursor.
            If pCurDef IsNot Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(pCurDef) Then System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pCurDef)
            End If

        End Try


    End Sub
    'Funcion que busca un valor por defecto, devuelve Nothing en caso de que no exista una entrada
    Shared Function GetValor(ByVal tabla As String, ByVal campo As String) As String
        ' The key is built and lower-cased exactly as in CargarDatos, so lookups ignore the case
        ' of tabla and campo.
        Dim key = String.Format("{0}|{1}", tabla, campo).ToLower
        If _defaults.ContainsKey(key) Then
            Return _defaults(key)
        Else
            Return Nothing 'DEVOLVER NOTHING PARA MANEJARLO COMO NULL. ASI EN CASO DE UN ERROR DEJAREMOS VACIO EL CAMPO
        End If
    End Function
    'Funcion que busca un valor por defecto
    'tabla y campo son los datos de las columnas del diccionario donde tiene que buscar. valorPorDefecto es el valor que se retorna si el diccionario no tiene valores
    Shared Function GetValor(ByVal tabla As String, ByVal campo As String, Optional ByVal valorPorDefecto As String = "") As String
        ' A call with only two arguments binds to the overload without the optional parameter.
        ' This one is reached only when valorPorDefecto is passed explicitly.
        Dim key = String.Format("{0}|{1}", tabla, campo).ToLower
        If _defaults.ContainsKey(key) Then
            Return _defaults(key)
        Else
            Return valorPorDefecto
        End If
    End Function 'FIN FUNCION

End Class
#End Region

#Region "Recintos y Parcelas"

''' <summary>
''' Holds one recinto's geometry along with its ramal, pk and classification fields, mirroring the
''' ownership fields of cSdo_TramosTuberia.
''' </summary>
Public Class cSdo_Recintos
    Public Property Shape As ESRI.ArcGIS.Geometry.IGeometry
    Public Property IDRamal As Integer
    Public Property Ramal As String
    Public Property clave_obra As String
    Public Property red As String
    Public Property pk As Double
    Public Property tag As String
    Public Property publicar As String
    Public Property tipo As String
    Public Property Agrupacio As String
    Public Property Explotacio As String

    Public Property contratista As String
    Public Property projecte As String
    Public Property obra As String
End Class
#End Region
