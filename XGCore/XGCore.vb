Imports NLog
Imports System.IO

''' <summary>
''' MELRAVO Core project Enumerations
''' </summary>
''' <remarks></remarks>
Public Class Enums
    ''' <summary>
    ''' Xg Core error types to describe the error with greater clarity
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum ErrorTypes
        ''' <summary>
        ''' Members take values from 0 in declaration order, so inserting or reordering changes the
        ''' number of every later member.
        ''' </summary>
        None
        ''' <summary>Most generic error. Use this only when error can't be determined or is new</summary>
        InvalidSerialNumber
        TrialPeriodHasExpired
        SerialNumberIsIncorrect
        SuppliedCompanyNameDoesNotMatchthatEmbeddedInSerialNumber
        SerialNumberIsIncorrectForSuppliedProduct
        SerialNumberHasExpired
        ExpectedSystemNameIsBlank
        FailedToGetSystemNameFromId
        FailedToConvertLicenceNumber
        ConvertAlgorithmIsTooLong
        ProductIsNotInstalled
        InstallationDataCorupted
    End Enum

    Public Enum InstallerTypes
        ''' <summary>
        ''' Undefined is 0, the default for an unset field. Values follow declaration order.
        ''' </summary>
        Undefined
        Original
        CmsiAms
        SingleKey
        MultipleKey
    End Enum
End Class
''' <summary>
''' MELRAVO Core project Exceptions 
''' </summary>
''' <remarks></remarks>
Public Class XGException
    Inherits ApplicationException
    Public Sub New(message As String)
    End Sub

End Class
''' <summary>
''' General extension methods
''' </summary>
''' <remarks></remarks>
Public Module XGExtensions
    ''' <summary>
    ''' Uses the default Comparer for the type specified to test whether value is within the range lowerBound to upperBound.
    ''' </summary>
    ''' <typeparam name="T">Any type that implements <see cref="IComparable{T}"/></typeparam>
    ''' <param name="value">The value to be tested</param>
    ''' <param name="lowerBound">The lowest value, inclusive</param>
    ''' <param name="upperBound">The highest value, inclusive</param>
    ''' <returns>true if value is between lowerBound and upperBound, inclusive; otherwise, false</returns>
    <System.Runtime.CompilerServices.Extension()> _
    Public Function IsBetween(Of T As IComparable(Of T))( _
        value As T, _
        lowerBound As T, _
        upperBound As T) As Boolean

        ' Both ends are inclusive, so 5.IsBetween(1, 5) is True. A lower bound above the upper
        ' bound always gives False, as in 3.IsBetween(5, 1).
        Return ((lowerBound.CompareTo(value) <= 0) AndAlso (value.CompareTo(upperBound) <= 0))

    End Function

    ''' <summary>
    ''' Filters a sequence of values based on a predicate. Each element's predicate is generated based on the given selector and the upper and lower
    ''' bounds
    ''' </summary>
    ''' <typeparam name="TSource">Type of the value in the sequence to filter</typeparam>
    ''' <typeparam name="TResult">Result of the selector function, must be comparable</typeparam>
    ''' <param name="source">The sequence to filter</param>
    ''' <param name="selector">The selector to generate the value to compare</param>
    ''' <param name="lowest">The lower bound, inclusive</param>
    ''' <param name="highest">The higher bound, inclusive</param>
    ''' <returns>A filtered sequence</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function Between(Of TSource, TResult As IComparable(Of TResult))( _
        source As IEnumerable(Of TSource), _
        selector As Func(Of TSource, TResult), _
        lowest As TResult, _
        highest As TResult) As IEnumerable(Of TSource)

        ' The filter is deferred: selector runs for each element only when the result is
        ' enumerated, and again on each enumeration.
        Return source.Where(Function(s) IsBetween(selector(s), lowest, highest))
    End Function

    ''' <summary>
    ''' Filters a sequence of values based on a predicate. Each element's predicate is generated based on the default Comparer
    ''' and the upper and lower bounds
    ''' </summary>
    ''' <typeparam name="TSource">Type of the value in the sequence to filter</typeparam>
    ''' <param name="source">The sequence to filter</param>
    ''' <param name="lowest">The lower bound, inclusive</param>
    ''' <param name="highest">The higher bound, inclusive</param>
    ''' <returns>A filtered sequence</returns>
    <Runtime.CompilerServices.Extension()> _
    Public Function Between(Of TSource As IComparable(Of TSource))( _
        source As IEnumerable(Of TSource), _
        lowest As TSource, _
        highest As TSource) As IEnumerable(Of TSource)

        Return source.Where(Function(s) IsBetween(s, lowest, highest))
    End Function
    ''' <summary>
    ''' Gets an item
    ''' </summary>
    ''' <typeparam name="T"></typeparam>
    ''' <param name="x">item to get</param>
    ''' <returns>An item</returns>
    ''' <remarks></remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function Self(Of T)(ByVal x As T) As T
        Return x
    End Function
    ''' <summary>
    ''' Checks whether something is in list of items
    ''' </summary>
    ''' <typeparam name="T">Any Type of item</typeparam>
    ''' <param name="source">An item</param>
    ''' <param name="list">A list of items</param>
    ''' <returns></returns>
    ''' <remarks>True if item is in list</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function [In](Of T)(ByVal source As T, ByVal ParamArray list As T()) As Boolean
        ' Uses default equality. An empty list gives False. Called as x.In(1, 2, 3).
        Return list.Contains(source)
    End Function
    ''' <summary>
    ''' Checks whether something is in list of items
    ''' </summary>
    ''' <typeparam name="T">Any Type of item</typeparam>
    ''' <param name="item">An item</param>
    ''' <param name="list">A list of items</param>
    ''' <returns></returns>
    ''' <remarks>True if item is in list</remarks>
    <Runtime.CompilerServices.Extension()> _
    Public Function [In](Of T)(ByVal item As T, ByVal list As IEnumerable(Of T)) As Boolean
        Return list.Contains(item)
    End Function
End Module
''' <summary>
''' Facilitates loading of external assemblies
''' </summary>
''' <remarks></remarks>
Public Class XGPluginLoader

    ''' <summary>
    ''' Our logger
    ''' </summary>
    ''' <remarks></remarks>
    Private ReadOnly _logger As Logger = LogManager.GetCurrentClassLogger()

    ''' <summary>
    ''' List of all the dll file names
    ''' </summary>
    Private ReadOnly _dlls As New List(Of String)
    ''' <summary>
    ''' Dictionary of Types and their associated Assembly
    ''' </summary>
    Private ReadOnly _types As New Dictionary(Of Type, System.Reflection.Assembly)
    ''' <summary>
    ''' Dictionary of Types and a list containing their interfaces
    ''' </summary>
    Private ReadOnly _interfaces As New Dictionary(Of Type, List(Of Type))
    ''' <summary>
    ''' Dictionary of Types and their associated instance
    ''' </summary>
    Private ReadOnly _instances As New Dictionary(Of Type, Object)
    ''' <summary>
    ''' Prepare plugins 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PreparePlugins()
        ' Any failure reaches the caller as a plain Exception with the specific error as
        ' InnerException. Because New calls this, a failed scan means no loader is constructed.
        Try
            FindAssemblies()
            GetTypes()
        Catch ex As Exception
            _logger.ErrorException("An unknown error occurred while loading plugins.", ex)
            Throw New Exception("An unknown error occurred while loading plugins.", ex)
        End Try
    End Sub
    ''' <summary>
    ''' Find assemblies 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub FindAssemblies()
        Try
            Dim basedir As String = System.AppDomain.CurrentDomain.BaseDirectory
            Dim plugindir As String = Path.Combine(basedir, "plugins")
            ' Subfolders of plugins are searched too. The folder is found from the application
            ' base directory, not the current directory.
            _dlls.AddRange(Directory.GetFiles(plugindir, "*.dll", SearchOption.AllDirectories))
        Catch ex As DirectoryNotFoundException
            ' Swallow the exception, just means there's no plugins!
        Catch ex As IOException
            _logger.ErrorException("IO error when loading plugins.", ex)
            Throw New IOException("IO error when loading plugins.", ex)
        Catch ex As Exception
            _logger.ErrorException("Unknown error when loading plugins.", ex)
            Throw New Exception("Unknown error when loading plugins.", ex)
        End Try

        For Each dll In _dlls
            _logger.Debug(dll)
        Next
    End Sub
    ''' <summary>
    ''' Gets types in the assmblies
    ''' </summary>
    ''' <remarks></remarks>
    <DebuggerStepThrough()> _
    Private Sub GetTypes()
        For Each Dll In _dlls
            Dim dllassembly As System.Reflection.Assembly
            Dim dlltypes() As Type

            Try
                ' An unrecoverable load error stops the whole scan. Only a file that is not a
                ' valid assembly is skipped.
                dllassembly = System.Reflection.Assembly.LoadFile(Dll)
            Catch ex As FileNotFoundException
                Dim message As String = String.Format("The plugin '{0}' was removed from the plugins folder while the program was running.", Dll)
                _logger.ErrorException(message, ex)
                Throw New FileNotFoundException(message, ex)
            Catch ex As BadImageFormatException
                Dim message As String = String.Format("The plugin '{0}' is invalid. Ignored.", Dll)
                _logger.ErrorException(message, ex)
                Continue For
            Catch ex As Exception
                _logger.ErrorException("Unhandled exception", ex)
                Throw
            End Try

            Try
                ' A partly loadable assembly aborts loading of all plugins, not just this one.
                dlltypes = dllassembly.GetTypes
            Catch ex As System.Reflection.ReflectionTypeLoadException
                Dim message As String = String.Format("Unable to load at least some of the types in '{0}'.", Dll)
                _logger.ErrorException(message, ex)
                Throw New Exception(message, ex)
            End Try

            For Each type In dlltypes.Where(Function(candidate) candidate IsNot Nothing)
                Dim typeInterfaces As New List(Of Type)
                Try
                    typeInterfaces.AddRange(type.GetInterfaces)
                Catch ex As System.Reflection.TargetInvocationException
                    Dim message As String = String.Format("Unable to get the interfaces on '{0}'", type.FullName)
                    _logger.ErrorException(message, ex)
                    Throw New System.Reflection.TargetInvocationException(message, ex)
                End Try
                ' A type already recorded keeps its first assembly and interface list. Add would
                ' throw on a repeated key.
                If Not _types.ContainsKey(type) Then _types.Add(type, dllassembly)
                If Not _interfaces.ContainsKey(type) Then _interfaces.Add(type, typeInterfaces)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Gets plugins by inheritance
    ''' </summary>
    ''' <typeparam name="T">The type to get</typeparam>
    ''' <returns>list of T</returns>
    ''' <remarks></remarks>
    Private Function GetPluginsByInheritance(Of T)() As List(Of T)
        Dim returnlist As New List(Of T)

        For Each type In _types.Keys
            If RecursivelyCheckType(type, GetType(T)) Then
                ' Each matching type gets one instance, shared by all later GetPlugins calls.
                ' Unlike the interface path, a failure to create it, such as no public
                ' parameterless constructor, propagates to the caller.
                If Not _instances.ContainsKey(type) Then _instances.Add(type, Activator.CreateInstance(type))
                returnlist.Add(_instances(type))
            End If
        Next

        Return returnlist
    End Function
    ''' <summary>
    ''' Recursively checks type
    ''' </summary>
    ''' <param name="inheritedType">Inherited Type</param>
    ''' <param name="searchType">The Type of item to search for</param>
    ''' <returns>true if found, false otherwise</returns>
    ''' <remarks></remarks>
    Private Function RecursivelyCheckType(ByVal inheritedType As Type, ByVal searchType As Type) As Boolean
        ' The equality test must come before the Object test, so that searching for Object itself
        ' matches. Example: with C inheriting B inheriting A, a search for A visits C, then B,
        ' then A and returns True.
        If inheritedType Is searchType Then Return True
        If inheritedType Is GetType(Object) Then Return False
        ' Interfaces have no BaseType, so the walk ends here for them.
        If inheritedType Is Nothing Then Return False

        Return RecursivelyCheckType(inheritedType.BaseType, searchType)
    End Function
    ''' <summary>
    ''' Gets plugins that implement a particular interface
    ''' </summary>
    ''' <typeparam name="T">Some interface</typeparam>
    ''' <returns>List of T</returns>
    ''' <remarks></remarks>
    Public Function GetPluginsByInterface(Of T)() As List(Of T)
        Dim returnlist As New List(Of T)

        For Each keyvaluepair In _interfaces
            ' GetInterfaces lists every implemented interface, inherited ones included. Interfaces
            ' and abstract classes that extend T match too, but creating them fails and the Catch
            ' logs the failure and leaves them out.
            If keyvaluepair.Value.Contains(GetType(T)) Then
                If _instances.ContainsKey(keyvaluepair.Key) Then
                    returnlist.Add(_instances(keyvaluepair.Key))
                Else
                    Dim instance As T
                    ' A type whose creation fails is not cached, so it is tried again on every
                    ' call.
                    Try
                        instance = Activator.CreateInstance(keyvaluepair.Key)
                        _instances.Add(keyvaluepair.Key, instance)
                        returnlist.Add(instance)
                    Catch ex As Exception
                        _logger.ErrorException(String.Format("Unable to create the plugin '{0}'.", keyvaluepair.Key.FullName), ex)
                    End Try
                End If
            End If
        Next

        Return returnlist
    End Function
    ''' <summary>
    ''' Initialises a new instance of the XGPluginLoader class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' The plugins folder is scanned and all assemblies loaded at construction.
        PreparePlugins()
    End Sub
    ''' <summary>
    ''' Resets plugins 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ResetPlugins()
        ' All caches are cleared before rescanning, so previously created instances and
        ' SetInstance objects are no longer returned. Assemblies already loaded stay loaded in the
        ' AppDomain.
        _dlls.Clear()
        _types.Clear()
        _interfaces.Clear()
        _instances.Clear()
        PreparePlugins()
    End Sub
    ''' <summary>
    ''' Gets instance of each plugin as a list
    ''' </summary>
    ''' <typeparam name="T">Type of plugin</typeparam>
    ''' <returns>Enumerable list of plugins</returns>
    ''' <remarks>Creates the instance if it doesn't exist</remarks>
    Public Function GetPlugins(Of T)() As List(Of T)

        ' An interface T is matched against implemented interfaces, a class T against the
        ' base-class chain.
        If GetType(T).IsInterface Then
            Return GetPluginsByInterface(Of T)()
        Else
            Return GetPluginsByInheritance(Of T)()
        End If

    End Function
    ''' <summary>
    ''' Gets a standard type with the specified fully qualified name
    ''' </summary>
    ''' <param name="fullName">The full name of the Type</param>
    ''' <returns>Type or nothing</returns>
    ''' <remarks></remarks>
    Public Function GetDllType(ByVal fullName As String) As Type
        For Each entry In _types
            ' The first type with this FullName in dictionary order is returned. If two plugins
            ' define the same name, only one is reachable here.
            If entry.Key.FullName = fullName Then Return entry.Key
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Set an instance of a non-plugin in the instance array. This can be used to share objects
    ''' </summary>
    ''' <param name="instance">The instance to set</param>
    ''' <remarks></remarks>
    Public Sub SetInstance(ByVal instance As Object)
        ' Keyed by the runtime type, replacing any earlier instance. If that type is among the
        ' loaded plugin types, GetPlugins returns this object instead of creating one. A Nothing
        ' instance throws on GetType.
        If _instances.ContainsKey(instance.GetType) Then
            _instances(instance.GetType) = instance
        Else
            _instances.Add(instance.GetType, instance)
        End If
    End Sub

End Class
''' <summary>
''' A easy to serialise dictionary class
''' </summary>
''' <remarks></remarks>
<System.Xml.Serialization.XmlRoot("dictionary")> _
Public Class SerializableDictionary(Of TKey, TValue)
    Inherits Dictionary(Of TKey, TValue)
    Implements System.Xml.Serialization.IXmlSerializable
    ''' <summary>
    ''' Gets the schema 
    ''' </summary>
    ''' <returns>null</returns>
    ''' <remarks>Always returns nothing</remarks>
    Public Function GetSchema() As System.Xml.Schema.XmlSchema Implements System.Xml.Serialization.IXmlSerializable.GetSchema
        Return Nothing
    End Function
    ''' <summary>
    ''' Reads a xml Dictionary
    ''' </summary>
    ''' <param name="reader">The reader to read from</param>
    ''' <remarks></remarks>
    Public Sub ReadXml(ByVal reader As System.Xml.XmlReader) Implements System.Xml.Serialization.IXmlSerializable.ReadXml
        Dim keySerializer As System.Xml.Serialization.XmlSerializer = _
        New System.Xml.Serialization.XmlSerializer(GetType(TKey))
        Dim valueSerializer As System.Xml.Serialization.XmlSerializer = _
        New System.Xml.Serialization.XmlSerializer(GetType(TValue))
        ' This must be read before Read(), which moves past the start tag. An empty <dictionary/>
        ' has no end tag, so returning early keeps ReadEndElement below from failing.
        Dim wasEmpty As Boolean = reader.IsEmptyElement

        reader.Read()

        If wasEmpty Then
            Return
        End If

        ' Loop until the closing dictionary tag. Each pass reads one item of the form
        ' <item><key>...</key><value>...</value></item>, the same shape WriteXml produces.
        While reader.NodeType <> System.Xml.XmlNodeType.EndElement

            reader.ReadStartElement("item")

            reader.ReadStartElement("key")
            Dim key As TKey = CType(keySerializer.Deserialize(reader), TKey)
            reader.ReadEndElement()

            reader.ReadStartElement("value")
            Dim value As TValue = CType(valueSerializer.Deserialize(reader), TValue)
            reader.ReadEndElement()

            ' Entries are added onto the current contents without clearing them. A key repeated in
            ' the XML, or already present, makes Add throw.
            Me.Add(key, value)

            reader.ReadEndElement() ' item
            ' Skips whitespace between items so the loop test sees the next item or the closing
            ' tag.
            reader.MoveToContent()
        End While
        ' Consumes the closing dictionary tag, leaving the reader after this element for the
        ' caller.
        reader.ReadEndElement() ' dictionary
    End Sub

    Public Sub WriteXml(ByVal writer As System.Xml.XmlWriter) Implements System.Xml.Serialization.IXmlSerializable.WriteXml
        Dim keySerializer As System.Xml.Serialization.XmlSerializer = _
        New System.Xml.Serialization.XmlSerializer(GetType(TKey))
        Dim valueSerializer As System.Xml.Serialization.XmlSerializer = _
        New System.Xml.Serialization.XmlSerializer(GetType(TValue))

        ' Only the items are written. The enclosing element comes from the caller's serializer,
        ' named "dictionary" by the XmlRoot attribute.
        For Each key As TKey In Me.Keys
            writer.WriteStartElement("item")

            writer.WriteStartElement("key")
            keySerializer.Serialize(writer, key)
            writer.WriteEndElement()

            writer.WriteStartElement("value")
            Dim value As TValue = Me(key)
            valueSerializer.Serialize(writer, value)
            writer.WriteEndElement()

            writer.WriteEndElement()
        Next
    End Sub
End Class
