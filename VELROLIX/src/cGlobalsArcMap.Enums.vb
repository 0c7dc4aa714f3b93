' Declares three public enumerations nested in cGlobalsArcMap, which other code refers to as
' cGlobalsArcMap.TipoRamal and so on.
Option Compare Text

Imports System.Data.SqlClient
Imports System.Management
Imports Microsoft.Office.Interop
Imports Newtonsoft.Json

Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.SystemUI
Imports ESRI.ArcGIS.Geoprocessing
Imports ESRI.ArcGIS.Geoprocessor
Imports ESRI.ArcGIS.Catalog.DatabaseExplorer
Imports ESRI.ArcGIS.DatasourcesFile

Partial Public Class cGlobalsArcMap

    ''' <summary>
    ''' The members take the default values 0 and 1, so an uninitialised TipoRamal equals
    ''' RamalSecundaria.
    ''' </summary>
    Public Enum TipoRamal
        RamalSecundaria
        Ramal3Ria
    End Enum

    ''' <summary>
    ''' Values run from 0 for Desague to 4 for MacizoV, in declaration order.
    ''' </summary>
    Public Enum tipoElementPerfilPlanta
        Desague
        Ventosa
        ElementoGenerico
        Seccionamiento
        MacizoV
    End Enum

    Public Enum tipoAgregaEstacion

        ''' <summary>
        ''' Numbering starts at 1, so Distancia is 2 and no member has the default value 0.
        ''' </summary>
        TAG = 1
        Distancia
    End Enum

End Class
