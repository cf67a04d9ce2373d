Imports System.Reflection
Imports System.Runtime.Serialization

''' <summary>
''' Set on the BinaryFormatter before a saved file (project, theme, table or pairs definition) is
''' read. It accepts only the types such a file can hold: the program's own classes, and the
''' primitives, String, Object and List(Of ...) that their fields use; generic arguments and array
''' elements are checked the same way. Any other type throws a SerializationException, whose
''' message the open handler shows to the user. Only Norvetix and mscorlib are searched, so no
''' other assembly is loaded, and the version stored in the file is not checked.
''' </summary>
Public Class SavedFileBinder
    Inherits SerializationBinder

    Private Shared ReadOnly OwnAssembly As Assembly = GetType(SavedFileBinder).Assembly

    Public Overrides Function BindToType(assemblyName As String, typeName As String) As Type
        Dim found As Type = Type.GetType(typeName & ", " & assemblyName, AddressOf FindAssembly, Nothing, False)
        If found Is Nothing OrElse Not IsAllowed(found) Then Throw New SerializationException("The file holds the type " & typeName & ", which no Norvetix file holds.")
        Return found
    End Function

    Private Shared Function FindAssembly(name As AssemblyName) As Assembly
        If name.Name = OwnAssembly.GetName().Name Then Return OwnAssembly
        If name.Name = GetType(Object).Assembly.GetName().Name Then Return GetType(Object).Assembly
        Return Nothing
    End Function

    Private Shared Function IsAllowed(t As Type) As Boolean
        If t.IsArray Then Return IsAllowed(t.GetElementType())
        If t.IsGenericType Then
            Dim definition As Type = t.GetGenericTypeDefinition()
            If definition IsNot GetType(List(Of )) AndAlso definition.Assembly IsNot OwnAssembly Then Return False
            Return t.GetGenericArguments().All(AddressOf IsAllowed)
        End If
        Return t.Assembly Is OwnAssembly OrElse t.IsPrimitive OrElse t Is GetType(String) OrElse t Is GetType(Object)
    End Function
End Class
