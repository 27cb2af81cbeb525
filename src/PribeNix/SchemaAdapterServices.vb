' Finds classes that implement a named interface in the .dll files of a folder, and later creates
' instances of them. FindProviders loads each file, and ExamineAssembly records each matching
' class as an AdapterItem holding its assembly path and full name. CreateInstance loads that
' assembly again and builds the class by name.
Imports System.IO
Imports System.Reflection

<CLSCompliant(True)> _
Public Class SchemaAdapterServices
    Private Sub New()
    End Sub

    Public Shared Function FindProviders(path As String, interfaceName As String) As Collections.ObjectModel.Collection(Of IAdapterItem)
        Dim adapters As New Collections.ObjectModel.Collection(Of IAdapterItem)
        ' Files are visited from the last entry to the first, so adapters come out in reverse of
        ' the folder listing. The function returns Nothing, not an empty collection, when no class
        ' matches.
        Dim AssembliesFound As String() = Directory.GetFileSystemEntries(path, "*.dll")
        Dim assembliesFoundIndex As Integer = AssembliesFound.Length - 1

        Do While (assembliesFoundIndex >= 0)
            ' Load failures other than the two caught here, such as a file that cannot be read,
            ' leave this method as exceptions.
            Try
                ExamineAssembly(Assembly.LoadFile(AssembliesFound(assembliesFoundIndex)), interfaceName, adapters)
            Catch ex As ReflectionTypeLoadException
                'This assembly may not contain any type of interest to us,
                'do nothing
            Catch ex As BadImageFormatException
                ' some library use this extension but are not dlls
            End Try
            assembliesFoundIndex -= 1
        Loop

        If adapters.Count <> 0 Then
            Return adapters
        End If

        Return Nothing
    End Function

    Private Shared Sub ExamineAssembly(objDLL As [Assembly],
                                       interfaceName As String,
                                       adapters As Collections.ObjectModel.Collection(Of IAdapterItem))

        Dim types As Type() = Nothing
        Dim candidateType As Type
        Dim adapter As IAdapterItem

        ' If GetTypes fails, the exception goes back to FindProviders, which skips the whole
        ' assembly; no type from it is added.
        Try
            types = objDLL.GetTypes()
        Catch ex As ReflectionTypeLoadException

            Throw ex
        End Try

        If (types IsNot Nothing) Then
            For Each candidateType In types
                If (candidateType Is Nothing) Then
                    Continue For
                End If

                ' IsPublic is false for every nested type, so this check is what keeps nested
                ' classes out.
                If (Not candidateType.IsPublic) Then
                    Continue For
                End If

                'We don't want nested classes and
                'we don't want abstract classes
                If (((candidateType.Attributes And TypeAttributes.Abstract) <> TypeAttributes.Abstract) _
                    AndAlso (Not candidateType.GetInterface(interfaceName, True) Is Nothing)) Then
                    ' The interface is matched by name, ignoring case, whatever assembly it comes
                    ' from. ObtainSchemaFactories' TryCast later drops any class whose interface
                    ' is a different type.
                    adapter = New AdapterItem
                    adapter.AssemblyPath = objDLL.Location
                    adapter.ClassName = candidateType.FullName
                    adapters.Add(adapter)
                End If
            Next
        End If
    End Sub

    Public Shared Function CreateInstance(adapter As IAdapterItem) As Object
        If adapter Is Nothing Then
            Throw New ArgumentNullException("adapter")
        End If

        Try
            Dim objDLL As [Assembly] = [Assembly].LoadFrom(adapter.AssemblyPath)
            ' Assembly.CreateInstance uses the public parameterless constructor and returns
            ' Nothing when no type has that name. ObtainSchemaFactories then drops that Nothing.
            Return objDLL.CreateInstance(adapter.ClassName)
        Catch
            Throw
        End Try
    End Function
End Class
