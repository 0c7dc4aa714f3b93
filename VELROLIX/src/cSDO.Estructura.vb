' Keeps the SDO feature classes of the project's file geodatabase in step with the field list that
' the rest of the program writes to. Five group checks run first. Then one block per feature class
' opens the class through oSDOfws, adds the fields it lacks and releases it. All of these blocks
' share the single variable oTest. When a block's Catch runs, whether oTest is Nothing tells an
' open failure (so the template class is copied) apart from a field failure (so the class is kept
' as it is). For that reason every block must leave oTest at Nothing before the next block starts.
' A failure that escapes a block, such as a copy that throws, lands in the outer handler and ends
' the pass.
Imports ESRI.ArcGIS.Geodatabase
Imports ESRI.ArcGIS.Geometry
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.esriSystem
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.DataSourcesGDB
Imports System.IO
Imports ESRI.ArcGIS.Catalog
Imports ESRI.ArcGIS.DataSourcesFile
Imports ESRI.ArcGIS.CatalogUI
Imports ESRI.ArcGIS.Geoprocessing
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.Framework
Imports Microsoft.Office.Interop
Imports ESRI.ArcGIS.Geoprocessor


Partial Public Class cSDO


    ''' <summary>
    ''' Brings every SDO feature class in oSDOfws up to the current field list. For each class it
    ''' adds only the fields FindField cannot find, and if opening the class throws, it
    ''' copies the class from the template SDO.gdb under sDatosPath into the GEO dataset of
    ''' sPathSDOgdb. Existing fields are never altered, renamed or removed, so a changed type or
    ''' length below reaches only classes that still lack that field. Classes are handled in a fixed
    ''' order.
    ''' </summary>
    Public Sub checkSDOStructure()
        'Necessitem algunes modificacions del SDO
        'Ajuntar classes on el SDO és diferent per facilitar la migracio
        Dim oTest As IFeatureClass = Nothing
        ' These five checks sit before the outer Try, so an exception escaping any of them leaves
        ' checkSDOStructure before a single feature class below is opened. bback takes each
        ' Boolean in turn, and nothing reads it afterwards, so the class blocks run whatever these
        ' checks return.
        Dim bback As Boolean = checkSDOStructureDesagues()
        bback = checkSDOStructureVentosas()
        bback = checkSDOStructureHidrantes()
        bback = checkSDOStructureTomas_lin()
        bback = checkSDOStructureGenericas()

        ' This is the outer handler for the whole class list. An exception raised inside an inner
        ' Catch, such as a copy that throws, is not handled by that inner Try and arrives here
        ' instead. That ends the pass: every class after the failing one keeps its current schema
        ' until the next call.
        Try
            ' Each check-then-add line can be repeated safely, because FindField returns -1 only
            ' for a field the class lacks, so a repeat call adds nothing. A class whose list
            ' stopped partway resumes at its first missing field on the next call.
            Try
                ' OpenFeatureClass throws when the class is not in the workspace, and that sends
                ' control to the Catch that copies it from the template. When an AddField below
                ' throws, the class exists and the Catch leaves it as it is.
                oTest = oSDOfws.OpenFeatureClass("MovTerras_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                ' Ramal is created 50 characters wide here and in Ejes_ZM_SDO and
                ' Ejes_Desagues_SDO, but 75 wide in every class from pk_SDO on. A class that
                ' already has Ramal keeps its existing width whichever list it matches.
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                ' pki, pkf and pk are doubles, so chainage values keep their fractional part.
                ' Width applies only to string fields, which is why every numeric and date field
                ' in this method passes 0 as its length.
                If oTest.FindField("pki") = -1 Then AddField(oTest, "pki", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("pkf") = -1 Then AddField(oTest, "pkf", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                If oTest.FindField("tub_material") = -1 Then AddField(oTest, "tub_material", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("tipus_tuberia") = -1 Then AddField(oTest, "tipus_tuberia", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)

                ' fase and fase123 are small integers, a 16-bit type, so each can hold values only
                ' from -32768 to 32767.
                If oTest.FindField("fase") = -1 Then AddField(oTest, "fase", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("fase123") = -1 Then AddField(oTest, "fase123", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)

            Catch
                ' oTest gets a value only when OpenFeatureClass returns, and the previous block
                ' reset it to Nothing. So a non-Nothing value here means the class opened and an
                ' AddField threw. Exit Try then jumps to the release after End Try, and the fields
                ' listed after the failing one are not tried again until the next call.
                If oTest IsNot Nothing Then Exit Try
                ' The argument is three parts split by "|": the template class, the target dataset
                ' and the output name. These match the inputs of the FeatureClassToFeatureClass
                ' tool. For example, with sDatosPath "D:\d" and sPathSDOgdb "E:\p.gdb" it reads
                ' "D:\d\SDO\SDO.gdb\GEO\MovTerras_SDO|E:\p.gdb/GEO|MovTerras_SDO".
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\MovTerras_SDO|" & sPathSDOgdb & "/GEO|" & "MovTerras_SDO"
                ' The copy runs only when the class could not be opened. If it throws, the
                ' exception leaves this Catch, reaches the outer handler and skips every class
                ' below.
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            ' FinalReleaseComObject drops every runtime-callable-wrapper reference to the class
            ' now rather than at garbage collection. IsComObject guards the call because
            ' FinalReleaseComObject throws an ArgumentException for an object that is not a COM
            ' object.
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            ' This reset is what makes the next block's Catch test work. Without it, a failure to
            ' open the next class would find the old object still in oTest. Exit Try would then
            ' skip the template copy, and the missing class would not be created.
            oTest = Nothing

            'Ahora cargamos todas las SDO a la geodatabase SDO
            'Primero Ejes_zm_SDO

            'Hoy 02/04/2012 nos piden cambiar los nombres que salen en el SDO
            'cargados en la SDO gdb, y tengo que mantener los campos que tenemos hoy en el FWS gdb
            'con los nombres actuales más todos los nuevos los rellenaré con los nombres que nos mandaron

            Try
                ' Ejes_ZM_SDO shares idRamal, Ramal, clave_obra, red, fecha_import, publicar and
                ' contratista with MovTerras_SDO. It has no pki, pkf or pk; its starting chainage
                ' is the single double pkinicial.
                oTest = oSDOfws.OpenFeatureClass("Ejes_ZM_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("pkinicial") = -1 Then AddField(oTest, "pkinicial", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)

                ' idramalglobal is stored as text up to 35 characters, while idRamal is a 16-bit
                ' integer. Any code that moves a value between the two has to convert it.
                If oTest.FindField("idramalglobal") = -1 Then AddField(oTest, "idramalglobal", esriFieldType.esriFieldTypeString, 35, Nothing, Nothing)
                If oTest.FindField("ramal_explotacio") = -1 Then AddField(oTest, "ramal_explotacio", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                ' This test is correct only because the MovTerras_SDO block left oTest at Nothing.
                ' An open failure here therefore finds Nothing and goes on to the copy.
                If oTest IsNot Nothing Then Exit Try
                ' A class created by this copy has only the template's fields. The AddField list
                ' above is not applied to it in this pass; it is applied only when a later call
                ' opens the class successfully.
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Ejes_ZM_SDO|" & sPathSDOgdb & "/GEO|" & "Ejes_ZM_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' Ejes_Desagues_SDO keeps the 50-character Ramal of the first two classes. It adds
                ' an 11-character tag, plus tub_material, ramal_explotacio and the projecte, obra
                ' and executat flags.
                oTest = oSDOfws.OpenFeatureClass("Ejes_Desagues_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("tag") = -1 Then AddField(oTest, "tag", esriFieldType.esriFieldTypeString, 11, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                ' Here the name is looked up and created as tub_Material, with a capital M, while
                ' MovTerras_SDO, TramosTuberias_SDO and the other pipe classes use tub_material.
                If oTest.FindField("tub_Material") = -1 Then AddField(oTest, "tub_Material", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                If oTest.FindField("ramal_explotacio") = -1 Then AddField(oTest, "ramal_explotacio", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Ejes_Desagues_SDO|" & sPathSDOgdb & "/GEO|" & "Ejes_Desagues_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' pk_SDO is the only class with label (20 characters) and tipus (10 characters).
                ' Its Ramal is 75 wide, the width used by every class from here to the end.
                oTest = oSDOfws.OpenFeatureClass("pk_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("label") = -1 Then AddField(oTest, "label", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("tipus") = -1 Then AddField(oTest, "tipus", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                ' pk is a 32-bit integer in this class, whereas every other class here stores pk
                ' as a double. A fractional chainage therefore cannot be held in pk_SDO.
                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeInteger, 0, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
            Catch
                ' Only pk_SDO wraps its copy in its own Try. A failed copy shows a warning and the
                ' pass carries on to TramosTuberias_SDO, instead of ending in the outer handler as
                ' it does for the other classes.
                If oTest IsNot Nothing Then Exit Try
                Try
                    Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\pk_SDO|" & sPathSDOgdb & "/GEO|" & "pk_SDO"
                    g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
                Catch ex As Exception
                    ' The warning names only the class; the exception's message is not shown.
                    MsgBox("Error creando FeatureClass pk_SDO", MsgBoxStyle.Exclamation, "SIGOPRAM")
                End Try
            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' TramosTuberias_SDO carries all of MovTerras_SDO's fields (pki, pkf, pk,
                ' tub_material, tipus_tuberia, fase, fase123 and the shared key fields), plus
                ' projecte, obra and executat. Its Ramal is 75 wide rather than 50.
                oTest = oSDOfws.OpenFeatureClass("TramosTuberias_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("pki") = -1 Then AddField(oTest, "pki", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("pkf") = -1 Then AddField(oTest, "pkf", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("tub_material") = -1 Then AddField(oTest, "tub_material", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("tipus_tuberia") = -1 Then AddField(oTest, "tipus_tuberia", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)

                ' fase and fase123 appear here, in MovTerras_SDO, TerciariasPPIs_SDO and
                ' Estaciones_SDO, but not in TramosTuberiasLin_SDO.
                If oTest.FindField("fase") = -1 Then AddField(oTest, "fase", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("fase123") = -1 Then AddField(oTest, "fase123", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\TramosTuberias_SDO|" & sPathSDOgdb & "/GEO|" & "TramosTuberias_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' TramosTuberiasLin_SDO has the same list as TramosTuberias_SDO without fase and
                ' fase123. It still includes tipus_tuberia and tub_material.
                oTest = oSDOfws.OpenFeatureClass("TramosTuberiasLin_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("pki") = -1 Then AddField(oTest, "pki", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("pkf") = -1 Then AddField(oTest, "pkf", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                'Prevision
                If oTest.FindField("tub_material") = -1 Then AddField(oTest, "tub_material", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("tipus_tuberia") = -1 Then AddField(oTest, "tipus_tuberia", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\TramosTuberiasLin_SDO|" & sPathSDOgdb & "/GEO|" & "TramosTuberiasLin_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)

            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' Terciarias_SDO stores a single pk, with no pki or pkf. It adds explotacio and
                ' the two-character rega, and it carries projecte, obra and executat.
                oTest = oSDOfws.OpenFeatureClass("Terciarias_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)

                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)

                If oTest.FindField("tub_material") = -1 Then AddField(oTest, "tub_material", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                ' explotacio here is 75 characters wide. Parcelas_SDO and Recintos_SDO use a
                ' differently spelled explotacion/Explotacion that is only 11 wide.
                If oTest.FindField("explotacio") = -1 Then AddField(oTest, "explotacio", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("rega") = -1 Then AddField(oTest, "rega", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Terciarias_SDO|" & sPathSDOgdb & "/GEO|" & "Terciarias_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)

            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' TerciariasPPIs_SDO repeats Terciarias_SDO's list and adds fase, fase123 and
                ' fase_obra. It lacks projecte, obra and executat.
                oTest = oSDOfws.OpenFeatureClass("TerciariasPPIs_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)

                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("tub_material") = -1 Then AddField(oTest, "tub_material", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("explotacio") = -1 Then AddField(oTest, "explotacio", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("rega") = -1 Then AddField(oTest, "rega", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                ' fase_obra, like fase and fase123, is a 16-bit small integer. It is checked only
                ' here and in Estaciones_SDO.
                If oTest.FindField("fase") = -1 Then AddField(oTest, "fase", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("fase123") = -1 Then AddField(oTest, "fase123", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("fase_obra") = -1 Then AddField(oTest, "fase_obra", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\TerciariasPPIs_SDO|" & sPathSDOgdb & "/GEO|" & "TerciariasPPIs_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' Acometidas_SDO adds agrupacio, 7 characters wide, the same width as the
                ' agrupacion field in Parcelas_SDO and Recintos_SDO.
                oTest = oSDOfws.OpenFeatureClass("Acometidas_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)

                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)

                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("tub_material") = -1 Then AddField(oTest, "tub_material", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("agrupacio") = -1 Then AddField(oTest, "agrupacio", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing)

                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Acometidas_SDO|" & sPathSDOgdb & "/GEO|" & "Acometidas_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' Estaciones_SDO has the longest list in this method. It adds IDFuncion, NEquips,
                ' Tag, Tag_Obra, sguidestacio, the three fase fields, ramal_explotacio and the
                ' projecte, obra and executat flags to the shared key fields.
                oTest = oSDOfws.OpenFeatureClass("Estaciones_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)

                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("IDFuncion") = -1 Then AddField(oTest, "IDFuncion", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                ' NEquips is a 16-bit small integer, so equipment counts above 32767 cannot be
                ' stored.
                If oTest.FindField("NEquips") = -1 Then AddField(oTest, "NEquips", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)

                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                'Prevision
                If oTest.FindField("Tag") = -1 Then AddField(oTest, "Tag", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                ' Tag and Tag_Obra are 10 characters wide here and in Seccionamientos_SDO.
                ' Recintos_SDO creates its tag and tag_Obra 11 wide.
                If oTest.FindField("Tag_Obra") = -1 Then AddField(oTest, "Tag_Obra", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                If oTest.FindField("sguidestacio") = -1 Then AddField(oTest, "sguidestacio", esriFieldType.esriFieldTypeString, 36, Nothing, Nothing)
                If oTest.FindField("fase") = -1 Then AddField(oTest, "fase", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("fase123") = -1 Then AddField(oTest, "fase123", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("fase_obra") = -1 Then AddField(oTest, "fase_obra", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                'Insertant las definitivas
                If oTest.FindField("ramal_explotacio") = -1 Then AddField(oTest, "ramal_explotacio", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Estaciones_SDO|" & sPathSDOgdb & "/GEO|" & "Estaciones_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' Seccionamientos_SDO checks neither fecha_import nor contratista. A class built
                ' only through this list will lack both unless the template already has them.
                oTest = oSDOfws.OpenFeatureClass("Seccionamientos_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)

                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                'Prevision
                If oTest.FindField("Tag") = -1 Then AddField(oTest, "Tag", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("Tag_Obra") = -1 Then AddField(oTest, "Tag_Obra", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                'Insertant las definitivas
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Seccionamientos_SDO|" & sPathSDOgdb & "/GEO|" & "Seccionamientos_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing

            Try
                ' Parcelas_SDO is the only class with the SIT_ fields, area_neta and clave_aux. It
                ' checks projecte and obra but not executat.
                oTest = oSDOfws.OpenFeatureClass("Parcelas_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)

                If oTest.FindField("Agrupacion") = -1 Then AddField(oTest, "Agrupacion", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing)
                If oTest.FindField("Explotacion") = -1 Then AddField(oTest, "Explotacion", esriFieldType.esriFieldTypeString, 11, Nothing, Nothing)
                If oTest.FindField("area_neta") = -1 Then AddField(oTest, "area_neta", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                If oTest.FindField("pk") = -1 Then AddField(oTest, "pk", esriFieldType.esriFieldTypeDouble, 0, Nothing, Nothing)
                ' SIT_ID is a 32-bit integer. The SIT_ text fields range from 2 characters
                ' (SIT_Rega) to 250 (SIT_Link, SIT_Dir).
                If oTest.FindField("SIT_ID") = -1 Then AddField(oTest, "SIT_ID", esriFieldType.esriFieldTypeInteger, 0, Nothing, Nothing)
                If oTest.FindField("SIT_Link") = -1 Then AddField(oTest, "SIT_Link", esriFieldType.esriFieldTypeString, 250, Nothing, Nothing)
                If oTest.FindField("SIT_Nom") = -1 Then AddField(oTest, "SIT_Nom", esriFieldType.esriFieldTypeString, 150, Nothing, Nothing)
                If oTest.FindField("SIT_Tel") = -1 Then AddField(oTest, "SIT_Tel", esriFieldType.esriFieldTypeString, 150, Nothing, Nothing)
                If oTest.FindField("SIT_Rega") = -1 Then AddField(oTest, "SIT_Rega", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("SIT_Dir") = -1 Then AddField(oTest, "SIT_Dir", esriFieldType.esriFieldTypeString, 250, Nothing, Nothing)
                If oTest.FindField("SIT_EMail") = -1 Then AddField(oTest, "SIT_EMail", esriFieldType.esriFieldTypeString, 150, Nothing, Nothing)

                If oTest.FindField("clave_aux") = -1 Then AddField(oTest, "clave_aux", esriFieldType.esriFieldTypeString, 25, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                ' Parcelas_SDO is the only class whose open failure runs createFC.py before the
                ' usual FeatureClassToFeatureClass copy. Both run, in this order, and a throw from
                ' either reaches the outer handler.
                If oTest IsNot Nothing Then Exit Try
                ' The doubled quotes wrap each argument in quotes, so paths containing spaces stay
                ' as single arguments. The script receives, in order: "<sPathSDOgdb>/GEO",
                ' "Parcelas_SDO", "POLYGON", "<sDatosPath>/SDO/SDO.gdb/GEO/Parcelas_SDO" and
                ' "DISABLED".
                ExecutePY("createFC.py", """" & sPathSDOgdb & "/GEO"" ""Parcelas_SDO"" ""POLYGON"" """ & oProjecte.oGlobals.sDatosPath & "/SDO/SDO.gdb/GEO/Parcelas_SDO"" ""DISABLED""")

                ' This path uses backslashes for the template and "/GEO" for the target, the same
                ' form as every other class's copy argument.
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Parcelas_SDO|" & sPathSDOgdb & "/GEO|" & "Parcelas_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)

            End Try
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
            oTest = Nothing


            Try
                ' Recintos_SDO adds agrupacion, explotacion, the 11-character tag and tag_Obra,
                ' and a three-character tipo, on top of the shared key and flag fields.
                oTest = oSDOfws.OpenFeatureClass("Recintos_SDO")
                'Old SDO is idOperacio instead idRamal -> change in the file gdb
                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 20, Nothing, Nothing)
                If oTest.FindField("red") = -1 Then AddField(oTest, "red", esriFieldType.esriFieldTypeString, 10, Nothing, Nothing)
                If oTest.FindField("idRamal") = -1 Then AddField(oTest, "idRamal", esriFieldType.esriFieldTypeSmallInteger, 0, Nothing, Nothing)
                If oTest.FindField("ramal") = -1 Then AddField(oTest, "Ramal", esriFieldType.esriFieldTypeString, 75, Nothing, Nothing)
                If oTest.FindField("agrupacion") = -1 Then AddField(oTest, "agrupacion", esriFieldType.esriFieldTypeString, 7, Nothing, Nothing)
                If oTest.FindField("explotacion") = -1 Then AddField(oTest, "explotacion", esriFieldType.esriFieldTypeString, 11, Nothing, Nothing)

                If oTest.FindField("clave_obra") = -1 Then AddField(oTest, "clave_obra", esriFieldType.esriFieldTypeString, 4, Nothing, Nothing)
                If oTest.FindField("fecha_import") = -1 Then AddField(oTest, "fecha_import", esriFieldType.esriFieldTypeDate, 0, Nothing, Nothing)
                If oTest.FindField("publicar") = -1 Then AddField(oTest, "publicar", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("tag") = -1 Then AddField(oTest, "tag", esriFieldType.esriFieldTypeString, 11, Nothing, Nothing)
                If oTest.FindField("tag_Obra") = -1 Then AddField(oTest, "tag_Obra", esriFieldType.esriFieldTypeString, 11, Nothing, Nothing)
                ' tipo is only three characters wide, so longer type codes cannot be stored in it.
                If oTest.FindField("tipo") = -1 Then AddField(oTest, "tipo", esriFieldType.esriFieldTypeString, 3, Nothing, Nothing)


                If oTest.FindField("contratista") = -1 Then AddField(oTest, "contratista", esriFieldType.esriFieldTypeString, 30, Nothing, Nothing)
                If oTest.FindField("ramal_explotacio") = -1 Then AddField(oTest, "ramal_explotacio", esriFieldType.esriFieldTypeString, 50, Nothing, Nothing)
                If oTest.FindField("projecte") = -1 Then AddField(oTest, "projecte", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("obra") = -1 Then AddField(oTest, "obra", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)
                If oTest.FindField("executat") = -1 Then AddField(oTest, "executat", esriFieldType.esriFieldTypeString, 2, Nothing, Nothing)

            Catch
                If oTest IsNot Nothing Then Exit Try
                Dim sCamins As String = oProjecte.oGlobals.sDatosPath & "\SDO\SDO.gdb\GEO\Recintos_SDO|" & sPathSDOgdb & "/GEO|" & "Recintos_SDO"
                g_oGlobalsArcGis.ExecuteGeoProcess("FeatureClassToFeatureClass", sCamins)
            End Try
            ' This is the last class, so oTest is not reset; nothing after this point tests it.
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)

        Catch ex As Exception
            ' The message and stack trace are shown together. Any class after the one that failed
            ' keeps its old schema until checkSDOStructure is called again.
            MsgBox(ex.Message & vbCrLf & ex.StackTrace, MsgBoxStyle.OkOnly)
            ' This releases whichever class was still open when the exception escaped. After a
            ' failed open or copy, oTest is already Nothing, because the previous block reset it,
            ' so nothing is released.
            If oTest IsNot Nothing AndAlso Marshal.IsComObject(oTest) Then Marshal.FinalReleaseComObject(oTest)
        End Try

    End Sub

End Class
