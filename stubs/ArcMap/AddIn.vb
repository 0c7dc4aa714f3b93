' Stand-in for the desktop GIS host's add-in loading: registers the add-in's classes (their COM registration
' functions), starts its extensions, and creates its toolbars, menus, commands and tools by ProgId.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports ESRI.ArcGIS.ADF.BaseClasses
Imports ESRI.ArcGIS.ADF.CATIDs
Imports ESRI.ArcGIS.ArcMapUI
Imports ESRI.ArcGIS.esriSystem

''' <summary>The add-in assembly as the host sees it: its registered classes and the objects created from them.</summary>
Friend Class AddIn

    Public ReadOnly Assembly As Assembly
    ''' <summary>What went wrong while loading, one line each (also written to standard error).</summary>
    Public ReadOnly Problems As New List(Of String)

    Private ReadOnly m_app As MxApplication
    Private ReadOnly m_types As Type()
    ''' <summary>Created objects by ProgId; Nothing for a ProgId that could not be created.</summary>
    Private ReadOnly m_objects As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

    Public Sub New(ByVal assemblyName As String, ByVal app As MxApplication)
        m_app = app
        ' Loaded by name from the host's folder, the same place CreateObject looks for ProgIds.
        Assembly = Assembly.Load(assemblyName)
        Try
            m_types = Assembly.GetTypes()
        Catch ex As ReflectionTypeLoadException
            m_types = ex.Types.Where(Function(t) t IsNot Nothing).ToArray()
            Report("Some classes of " & assemblyName & " could not be loaded: " & ex.LoaderExceptions.FirstOrDefault()?.Message)
        End Try
    End Sub

    Public Sub Report(ByVal problem As String)
        Problems.Add(problem)
        Console.Error.WriteLine("ArcMap: " & problem)
    End Sub

    Private Shared Function Inner(ByVal ex As Exception) As Exception
        Do While (TypeOf ex Is TargetInvocationException OrElse TypeOf ex Is TypeInitializationException) AndAlso ex.InnerException IsNot Nothing
            ex = ex.InnerException
        Loop
        Return ex
    End Function

    ''' <summary>Calls every ComRegisterFunction of the add-in, as registering the dll does.</summary>
    Public Sub RegisterAll()
        For Each t As Type In m_types
            For Each m As MethodInfo In t.GetMethods(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Static)
                If m.GetCustomAttributes(GetType(ComRegisterFunctionAttribute), False).Length = 0 Then Continue For
                Try
                    m.Invoke(Nothing, New Object() {t})
                Catch ex As Exception
                    Report("Registration of " & t.FullName & " failed: " & Inner(ex).Message)
                End Try
            Next
        Next
    End Sub

    ''' <summary>The ProgId of a class: its ProgId attribute, else its full name.</summary>
    Public Shared Function ProgIdOf(ByVal t As Type) As String
        Dim a As ProgIdAttribute = CType(Attribute.GetCustomAttribute(t, GetType(ProgIdAttribute)), ProgIdAttribute)
        If a IsNot Nothing Then Return a.Value
        Return t.FullName
    End Function

    ''' <summary>The add-in's classes registered in a category, in registration order.</summary>
    Public Function Registered(ByVal category As ComponentCategory) As List(Of Type)
        Dim result As New List(Of Type)
        For Each id As Guid In category.ClassIds()
            Dim t As Type = m_types.FirstOrDefault(Function(x) x.IsClass AndAlso x.GUID = id)
            If t IsNot Nothing Then result.Add(t)
        Next
        Return result
    End Function

    Private Function TypeNamed(ByVal name As String) As Type
        Return m_types.FirstOrDefault(Function(t) t.IsClass AndAlso (String.Equals(ProgIdOf(t), name, StringComparison.OrdinalIgnoreCase) _
                                                                    OrElse String.Equals(t.FullName, name, StringComparison.OrdinalIgnoreCase) _
                                                                    OrElse String.Equals(t.Name, name, StringComparison.OrdinalIgnoreCase)))
    End Function

    ''' <summary>
    ''' The object of a ProgId, made once with CreateObject (a class of the add-in may also be named by its class
    ''' name); Nothing, with a problem reported, when it cannot be made.
    ''' </summary>
    Public Function Create(ByVal progId As String) As Object
        Dim o As Object = Nothing
        If m_objects.TryGetValue(progId, o) Then Return o
        Try
            o = Microsoft.VisualBasic.Interaction.CreateObject(progId)
        Catch ex As Exception
            Dim t As Type = TypeNamed(progId)
            If t Is Nothing Then
                Report("No class has the ProgId " & progId & " (" & Inner(ex).Message & ")")
            Else
                Try
                    o = Activator.CreateInstance(t)
                Catch ex2 As Exception
                    Report("Creating " & progId & " failed: " & Inner(ex2).ToString())
                End Try
            End If
        End Try
        m_objects(progId) = o
        Return o
    End Function

    ''' <summary>
    ''' Creates and starts the add-in's extensions: the class named by selector (a ProgId or class name) when given,
    ''' else every public class implementing IExtension (StartRegisteredExtensions starts those registered as
    ''' extensions, after registration).
    ''' Each gets Startup(application) and is added to the application's extensions.
    ''' </summary>
    Public Function StartExtensions(ByVal selector As String) As List(Of IExtension)
        Dim candidates As New List(Of String)
        If Not String.IsNullOrEmpty(selector) Then
            candidates.Add(selector)
        Else
            For Each t As Type In m_types
                If t.IsClass AndAlso t.IsPublic AndAlso Not t.IsAbstract AndAlso GetType(IExtension).IsAssignableFrom(t) _
                   AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing Then candidates.Add(ProgIdOf(t))
            Next
        End If
        Return Start(candidates)
    End Function

    ''' <summary>Starts the classes registered as extensions (MxExtension) that are not started yet.</summary>
    Public Function StartRegisteredExtensions() As List(Of IExtension)
        Dim candidates As New List(Of String)
        For Each t As Type In Registered(MxExtension.Category)
            If Not m_app.Extensions.Any(Function(e) e.GetType() Is t) Then candidates.Add(ProgIdOf(t))
        Next
        Return Start(candidates)
    End Function

    Private Function Start(ByVal candidates As List(Of String)) As List(Of IExtension)
        Dim started As New List(Of IExtension)
        For Each progId As String In candidates
            Dim ext As IExtension = TryCast(Create(progId), IExtension)
            If ext Is Nothing Then
                If m_objects(progId) IsNot Nothing Then Report(progId & " is not an extension (IExtension).")
                Continue For
            End If
            Try
                Dim data As Object = m_app
                ext.Startup(data)
                m_app.AddExtension(ext)
                started.Add(ext)
            Catch ex As Exception
                Report("Startup of the extension " & progId & " failed: " & Inner(ex).ToString())
            End Try
        Next
        Return started
    End Function

    ''' <summary>The add-in's toolbars (classes inheriting BaseToolbar), created.</summary>
    Public Function Toolbars() As List(Of BaseToolbar)
        Return BarsOf(Of BaseToolbar)(m_types.Where(Function(t) GetType(BaseToolbar).IsAssignableFrom(t)))
    End Function

    ''' <summary>
    ''' The add-in's menus that no toolbar holds (classes inheriting BaseMenu, or registered as command bars),
    ''' created; the host shows them in its menu bar.
    ''' </summary>
    Public Function Menus(ByVal onToolbars As ICollection(Of String)) As List(Of BaseMenu)
        Dim types As IEnumerable(Of Type) = m_types.Where(Function(t) GetType(BaseMenu).IsAssignableFrom(t)) _
            .Concat(Registered(MxCommandBars.Category).Where(Function(t) GetType(BaseMenu).IsAssignableFrom(t))).Distinct()
        Return BarsOf(Of BaseMenu)(types.Where(Function(t) Not onToolbars.Contains(ProgIdOf(t))))
    End Function

    Private Function BarsOf(Of T As BaseCommandBar)(ByVal types As IEnumerable(Of Type)) As List(Of T)
        Dim bars As New List(Of T)
        For Each barType As Type In types
            If barType.IsAbstract Then Continue For
            Dim bar As T = TryCast(Create(ProgIdOf(barType)), T)
            If bar IsNot Nothing Then bars.Add(bar)
        Next
        Return bars
    End Function

    ''' <summary>The ProgIds of the commands and tools that registered themselves (the host's Customize list).</summary>
    Public Function RegisteredCommands() As List(Of String)
        Return Registered(MxCommands.Category).Concat(Registered(ControlsCommands.Category)) _
            .Select(Function(t) ProgIdOf(t)).Distinct(StringComparer.OrdinalIgnoreCase).ToList()
    End Function

    ''' <summary>Shuts the started extensions down.</summary>
    Public Sub Shutdown()
        For Each ext As IExtension In m_app.Extensions
            Try
                ext.Shutdown()
            Catch ex As Exception
                Report("Shutdown of " & ext.GetType().FullName & " failed: " & Inner(ex).Message)
            End Try
        Next
    End Sub
End Class
