Imports System.Globalization

Namespace Sytaza.Traductor
''' <summary>
''' Pairs a culture code with a readable name. Both fields start empty so comparisons never meet
''' Nothing in a default instance.
''' </summary>
Public Class Traductor_Idioma

    Public Sub New()
        Me.Nombre = String.Empty
        Me.Codigo = String.Empty
    End Sub

    Public Property Nombre As String
    Public Property Codigo As String

    Public Shared Function ObtenerIdiomas() As List(Of Traductor_Idioma)
        ' SpecificCultures returns region cultures such as "es-ES", not neutral ones such as "es".
        Dim Idiomas As CultureInfo() = CultureInfo.GetCultures(CultureTypes.SpecificCultures Or CultureTypes.InstalledWin32Cultures)

        Dim Lista As New List(Of Traductor_Idioma)

        For Each iIdioma As CultureInfo In Idiomas

            Lista.Add(New Traductor_Idioma With {.Codigo = iIdioma.Name, .Nombre = iIdioma.DisplayName})

        Next

        ' Sorted by display name with the current culture's string comparison, so order can change
        ' with the thread culture.
        Lista.Sort(Function(x As Traductor_Idioma, y As Traductor_Idioma) x.Nombre.CompareTo(y.Nombre))

        Return Lista
    End Function

    Public Shared Function ObtenerIdiomaSistema() As Traductor_Idioma
        Dim i As Traductor_Idioma = Nothing

        If System.Threading.Thread.CurrentThread.CurrentUICulture IsNot Nothing Then
            ' If the UI culture is neutral, for example "es", no specific culture matches and this
            ' returns Nothing.
            i = ObtenerIdiomaPorCodigo(System.Threading.Thread.CurrentThread.CurrentUICulture.Name)
        End If

        Return i
    End Function

    Public Shared Function ObtenerIdiomaPorCodigo(ByVal codigo As String) As Traductor_Idioma
        Dim Idiomas As CultureInfo() = CultureInfo.GetCultures(CultureTypes.SpecificCultures Or CultureTypes.InstalledWin32Cultures)

        For Each iIdioma As CultureInfo In Idiomas
            ' Case is ignored by upper-casing both sides: "ES-es" finds "es-ES". A Nothing codigo
            ' throws.
            If iIdioma.Name.ToUpper = codigo.ToUpper Then
                ' Nombre here is NativeName, while ObtenerIdiomas and ObtenerCodigoPorIdioma use
                ' DisplayName. Because Equals also compares Nombre, the same culture can compare
                ' unequal across these methods.
                Return New Traductor_Idioma With {.Codigo = iIdioma.Name, .Nombre = iIdioma.NativeName}
            End If
        Next

        Return Nothing
    End Function

    Public Shared Function ObtenerCodigoPorIdioma(ByVal nombre As String) As Traductor_Idioma
        Dim Idiomas As CultureInfo() = CultureInfo.GetCultures(CultureTypes.SpecificCultures Or CultureTypes.InstalledWin32Cultures)

        For Each iIdioma As CultureInfo In Idiomas
            ' DisplayName depends on the installed UI language, so the accepted names vary between
            ' machines.
            If iIdioma.DisplayName.ToUpper = nombre.ToUpper Then
                Return New Traductor_Idioma With {.Codigo = iIdioma.Name, .Nombre = iIdioma.DisplayName}
            End If
        Next

        Return Nothing
    End Function

    Public Overrides Function Equals(obj As Object) As Boolean

        If Me Is Nothing AndAlso obj Is Nothing Then Return True
        If Me Is Nothing Then Return False
        If obj Is Nothing Then Return False
        If TypeOf obj Is Traductor_Idioma = False Then Return False

        With DirectCast(obj, Traductor_Idioma)

            ' Two instances are equal only when both Codigo and Nombre match, ignoring case.
            If Not String.Equals(.Codigo, Codigo, StringComparison.OrdinalIgnoreCase) Then Return False
            If Not String.Equals(.Nombre, Nombre, StringComparison.OrdinalIgnoreCase) Then Return False

        End With

        Return True
    End Function
End Class
End Namespace
