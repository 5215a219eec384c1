Imports System.Reflection
Imports System.Reflection.Assembly
Namespace Sytaza.Objetos
Friend Module Sytaza
    Public Function tienePropiedad(ByVal eObjeto As Object, ByVal ePropiedad As String) As Boolean
        ' Works on types, not values: for "A.B" it finds A on the runtime type of eObjeto, then B
        ' on A's declared property type. It returns False for an empty path, a missing segment, or
        ' any exception other than an ambiguous match. eObjeto must not be Nothing, because
        ' GetType is called outside the Try.
        If ePropiedad = "" Then
            Return False
        End If

        Dim Tipo As System.Type = eObjeto.GetType()

        For Each Pieza As String In ePropiedad.Split("."c)
            Try
                If Tipo.GetProperty(Pieza) Is Nothing Then
                    Return False
                End If

                Tipo = Tipo.GetProperty(Pieza).PropertyType
            Catch ex As System.Reflection.AmbiguousMatchException
                If Tipo.GetProperty(Pieza, BindingFlags.DeclaredOnly Or BindingFlags.Public Or BindingFlags.Instance) Is Nothing Then
                    Return False
                End If

                Tipo = Tipo.GetProperty(Pieza, BindingFlags.DeclaredOnly Or BindingFlags.Public Or BindingFlags.Instance).PropertyType
            Catch ex As Exception
                Return False
            End Try
        Next

        Return True
    End Function

    Public Function tieneMetodo(ByVal eObjeto As Object, ByVal eMetodo As String) As Boolean
        Dim Tipo As System.Type = eObjeto.GetType()
        ' Matches public methods by name only, so parameter lists are ignored. ObtenerValorMetodo
        ' resolves its method the same way.
        Return Not (Tipo.GetMethod(eMetodo) Is Nothing)
    End Function

    Public Function CrearObjetoEnsambladoString(ByVal eNombreEnsamblado As String) As Object
        ' Everything before the last dot is taken as the assembly name: "Lib.Modelo.Cliente"
        ' searches for an assembly named "Lib.Modelo". Only assemblies referenced by the executing
        ' assembly are tried. Nothing comes back when none matches or when loading fails.
        Dim NombreEnsambladoCorto As String = eNombreEnsamblado.Substring(0, eNombreEnsamblado.LastIndexOf("."c))
        Dim ObjetoCreado As Object = Nothing

        Try
            For Each Ensamblado As Object In System.Reflection.Assembly.GetExecutingAssembly.GetReferencedAssemblies()
                If Ensamblado.Name = NombreEnsambladoCorto Then
                    ObjetoCreado = System.Reflection.Assembly.Load(Ensamblado).CreateInstance(eNombreEnsamblado)
                    Exit For
                End If
            Next
        Catch ex As Exception
            ObjetoCreado = Nothing
        End Try

        Return ObjetoCreado
    End Function

    Public Function CrearObjetoClaseString(ByVal eNombreClase As String) As Object
        Try
            ' An unresolved name yields Nothing, so CreateInstance throws and the Catch returns
            ' Nothing. A type without a parameterless constructor ends the same way.
            Dim Tipo As System.Type = System.Type.GetType(eNombreClase)
            Return Activator.CreateInstance(Tipo)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function ObtenerValorPropiedad(ByVal eObjeto As Object, ByVal eNombrePropiedad As String) As Object

        ' Each segment is a late-bound get on the previous result: "Cliente.Direccion.Calle" reads
        ' Cliente, then Direccion from it, then Calle. Nothing here catches failures, so an
        ' invalid path throws to the caller.
        For Each Pieza As String In eNombrePropiedad.Split("."c)
            eObjeto = CallByName(eObjeto, Pieza, CallType.Get)
        Next

        Return eObjeto
    End Function

    Public Function FijarValorPropiedad(ByVal eObjeto As Object, ByVal eNombrePropiedad As String, ByVal eValor As Object) As Boolean
        Try
            Dim Piezas As String() = eNombrePropiedad.Split("."c)

            ' Reads every segment except the last to reach the object that owns the target
            ' property. For a one-segment path the loop does not run and the set applies to
            ' eObjeto directly.
            For i As Integer = 0 To Piezas.Length - 2
                eObjeto = CallByName(eObjeto, Piezas(i), CallType.Get)
            Next

            CallByName(eObjeto, Piezas(Piezas.Length - 1), CallType.Set, eValor)

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Function ObtenerValorMetodo(ByVal eObjeto As Object, ByVal eNombreMetodo As String, Optional ByVal eParametros As Object() = Nothing) As Object
        Return eObjeto.GetType.GetMethod(eNombreMetodo).Invoke(eObjeto, eParametros)
    End Function

End Module
End Namespace
