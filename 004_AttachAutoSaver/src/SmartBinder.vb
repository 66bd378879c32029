Imports System.Reflection
Imports System.Runtime.Serialization

''' <summary>
''' Reads pref.bin written by any build of this add-in: the add-in's own types are bound to the
''' loaded assembly whatever version the file names; other types bind as the file names them.
''' </summary>
Public Class SmartBinder
    Inherits SerializationBinder

    Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
        Dim thisAssembly As [Assembly] = [Assembly].GetExecutingAssembly()
        If New AssemblyName(assemblyName).Name = thisAssembly.GetName().Name Then
            Return thisAssembly.GetType(typeName)
        End If
        Return Type.GetType(typeName & ", " & assemblyName)
    End Function
End Class
