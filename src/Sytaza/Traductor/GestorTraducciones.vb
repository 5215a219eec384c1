' Translates the texts of Windows Forms controls through gettext-style .po dictionaries kept in a
' folder beside the assembly. The language comes at startup from a /lang= argument, the system
' language or es-ES. It is stored in the shared IdiomaEnUso, which also sets the thread cultures
' and raises IdiomaCambiado. __TraducirObjetos walks a form's control tree, records each original
' text once in the shared TextosBase keyed by its path, and replaces it with what __Traducir finds
' in the cached text of one .po file. Texts handled there are always translated from the recorded
' original, never from an earlier translation.
Imports System.Threading.Thread
Imports System.Globalization

Imports Microsoft.VisualBasic.FileIO

Imports SymeMex.Sytaza.Objetos.Sytaza
Imports SymeMex.Sytaza.Seguridad.Criptografia

Namespace Sytaza.Traductor
	''' -------------------------------------------------------------------------------------------------
	''' <summary>
	''' Implementa el gestor de las traducciones de QdUI
	''' </summary>
	''' --------------------------------------------------------------------------------
	Public NotInheritable Class GestorTraducciones
		''' <summary>
		''' Handler signature for IdiomaCambiado; NuevoIdioma is the value just assigned to
		''' IdiomaEnUso and may be Nothing.
		''' </summary>
		Public Delegate Sub IdiomaCambiadoEventHandler(ByVal NuevoIdioma As Traductor_Idioma)


#Region "Propiedades"
		Private Shared _Instancia As GestorTraducciones = Nothing
		Private Shared _IdiomaEnUso As Traductor_Idioma = Nothing

		''' <summary>
		''' Property names and dotted paths tried on every visited object, in this order; only those
		''' tienePropiedad reports are read and written.
		''' </summary>
		Private Shared ReadOnly Propiedades As String() = {"Text", "TextLine2", "TextLine1", "ValuesPrimary.Description", "ValuesPrimary.Heading", "ValuesSecondary.Description", "ValuesSecondary.Heading", "Values.Description", "Values.Heading", "Values.ExtraText", "HeaderText", "ToolTipBody", "ExtraText", "ToolTipTitle", "GlobalStrings.Abort", "GlobalStrings.Cancel", "GlobalStrings.Close", "GlobalStrings.Ignore", "GlobalStrings.OK", "GlobalStrings.Retry", "GlobalStrings.Today", "GlobalStrings.Yes"}
		''' <summary>
		''' Properties whose value is enumerated, each element being translated recursively as a
		''' child of the current object.
		''' </summary>
		Private Shared ReadOnly PropiedadesHijosColecciones As String() = {"Controls", "Items", "RibbonTabs", "Groups", "ButtonSpecs", "Columns"}
		Private Shared ReadOnly PropiedadesHijosObjetos As String() = {"ContextMenuStrip"}
		''' <summary>
		''' Original texts keyed "Form.Name...Property". The first value seen is kept, so after a
		''' switch from English back to French, "Aceptar" is translated again rather than "OK".
		''' </summary>
		Private Shared ReadOnly TextosBase As New Dictionary(Of String, String)
		''' <summary>
		''' Cache of one dictionary only: Key is the language code, Value is the whole file text.
		''' </summary>
		Private Shared DiccionarioCargado As New KeyValuePair(Of String, String)

		Public Shared Event IdiomaCambiado As IdiomaCambiadoEventHandler

		Public Shared ReadOnly Property Instancia As GestorTraducciones
			Get
				' The instance is created on the first read and reused afterwards.
				If _Instancia Is Nothing Then
					_Instancia = New GestorTraducciones
				End If
				Return _Instancia
			End Get
		End Property

		Public Shared Property IdiomaEnUso() As Traductor_Idioma
			Get
				Return _IdiomaEnUso
			End Get
			Set(ByVal value As Traductor_Idioma)
				' Nothing to Nothing changes nothing and raises no event.
				If IdiomaEnUso Is Nothing AndAlso value Is Nothing Then Exit Property

				' A change from or to Nothing raises the event without calling Equals on a Nothing
				' reference.
				If IdiomaEnUso Is Nothing OrElse value Is Nothing Then
					_IdiomaEnUso = value
					RaiseEvent IdiomaCambiado(value)
				ElseIf Not _IdiomaEnUso.Equals(value) Then
					_IdiomaEnUso = value
					RaiseEvent IdiomaCambiado(value)
				Else
					_IdiomaEnUso = value
				End If

				' The culture is set even when the language did not change. If value is Nothing or
				' its Codigo is not a valid culture name, the exception is caught and both
				' cultures get the culture that was current before.
				Dim CulturaInfo As CultureInfo = CurrentThread.CurrentCulture
				Try
					CurrentThread.CurrentCulture = New CultureInfo(value.Codigo)
					CurrentThread.CurrentUICulture = New CultureInfo(value.Codigo)
				Catch ex As Exception
					CurrentThread.CurrentCulture = CulturaInfo
					CurrentThread.CurrentUICulture = CulturaInfo

				End Try

			End Set
		End Property

		Public Shared ReadOnly Property CodigoIdiomaEnUso As String
			Get
				If IdiomaEnUso Is Nothing Then Return String.Empty
				Return IdiomaEnUso.Codigo
			End Get
		End Property

		Private ReadOnly Property RutaDiccionarios As String
			Get
				Dim RutaBase As String = System.Reflection.Assembly.GetExecutingAssembly().Location
				' The folder is "Languages\" plus the value EncriptarEnMD5 returns for the
				' assembly's simple name, under the folder holding the assembly file.
				Return My.Computer.FileSystem.CombinePath(My.Computer.FileSystem.GetParentPath(RutaBase), String.Format("Languages\{0}", EncriptarEnMD5(System.Reflection.Assembly.GetExecutingAssembly.GetName.Name)))
			End Get
		End Property

		Public ReadOnly Property DiccionariosDisponibles As List(Of Traductor_Idioma)
			Get
				Dim Resultados As New List(Of Traductor_Idioma)
				Dim Archivo As String
				Dim Idioma As Traductor_Idioma

				' Each file name without its extension must be a language code. Subfolders are
				' searched too. With no dictionaries folder, es-ES alone is listed.
				If My.Computer.FileSystem.DirectoryExists(RutaDiccionarios) Then
					For Each Archivo In My.Computer.FileSystem.GetFiles(RutaDiccionarios, SearchOption.SearchAllSubDirectories, "*.po")
						Idioma = Traductor_Idioma.ObtenerIdiomaPorCodigo(System.IO.Path.GetFileNameWithoutExtension(Archivo))
						Resultados.Add(Idioma)
					Next
				End If

				'Siempre está incluído el idioma "es-ES"
				Resultados.Add(Traductor_Idioma.ObtenerIdiomaPorCodigo("es-ES"))

				' With a single entry there is nothing to order.
				If Resultados.Count > 1 Then
					Resultados.Sort(AddressOf OrdenarDiccionarios)
				End If

				Return Resultados
			End Get
		End Property

#End Region

#Region "Métodos"
		''' <summary>
		''' Builds the same key as __TraducirObjetos, so the later ContainsKey check there finds the
		''' entry already stored.
		''' </summary>
		Private Sub GuardarDatosObjeto(ByVal Objeto As Object, ByVal NombreFormulario As String)
			Dim Identificador As String
			Dim PropiedadBusqueda As String
			Dim ValorCadena As String

			For Each PropiedadBusqueda In Propiedades
				If Not tienePropiedad(Objeto, PropiedadBusqueda) Then Continue For

				ValorCadena = CStr(ObtenerValorPropiedad(Objeto, PropiedadBusqueda))

				' Blank or whitespace-only texts are never recorded or translated.
				If String.IsNullOrEmpty(ValorCadena.Trim) Then Continue For

				Identificador = ObtenerIdentificadorObjeto(Objeto)
				Identificador = String.Format("{0}.{1}.{2}", NombreFormulario, Identificador, PropiedadBusqueda)
				If Not TextosBase.ContainsKey(Identificador) Then
					TextosBase.Add(Identificador, ValorCadena)
				End If
			Next

		End Sub

		''' <summary>
		''' An object without a Name property is identified by its hash code, and an empty Name
		''' gives an empty segment in the key.
		''' </summary>
		Private Function ObtenerIdentificadorObjeto(ByVal Objeto As Object) As String
			Dim Resultado As String = String.Empty
			If tienePropiedad(Objeto, "Name") Then
				Resultado = CStr(ObtenerValorPropiedad(Objeto, "Name"))
			Else
				Resultado = CStr(Objeto.GetHashCode)
			End If

			Return Resultado
		End Function


		Public Shared Sub EstablecerIdiomaAppOSistema()
			Dim CodigoIdioma As String = ""

			For Each Parametro As String In My.Application.CommandLineArgs
				' The prefix match ignores case, so "/LANG=fr-FR" yields "fr-FR"; only the first
				' such argument counts.
				If Parametro.ToLower.StartsWith("/lang=") Then
					CodigoIdioma = Parametro.Remove(0, "/lang=".Length)
					Exit For
				End If
			Next
			Dim Idioma As Traductor_Idioma = Nothing
			If Not String.IsNullOrEmpty(CodigoIdioma.Trim) Then
				Idioma = Traductor_Idioma.ObtenerIdiomaPorCodigo(CodigoIdioma)
			End If

			' The argument is accepted only if it matches an available dictionary, via Contains
			' and so via Equals. The system language is taken without that check.
			If Idioma Is Nothing OrElse Not (GestorTraducciones.Instancia.DiccionariosDisponibles.Contains(Idioma)) Then
				Idioma = Traductor_Idioma.ObtenerIdiomaSistema
			End If

			If Idioma Is Nothing Then
				Idioma = Traductor_Idioma.ObtenerIdiomaPorCodigo("es-ES")
			End If

			GestorTraducciones.IdiomaEnUso = Idioma
		End Sub


		''' <summary>
		''' Returns the whole text of the file Idioma.Codigo + ".po" under RutaDiccionarios, subfolders searched, or an
		''' empty string where there is none or no such folder. DiccionarioCargado keeps the last text read, keyed by code.
		''' </summary>
		Private Function ObtenerContenidoTraduccion(ByVal Idioma As Traductor_Idioma) As String
			' The file is read only when the requested code differs from the cached one. A missing
			' file caches an empty string, so later lookups for that code do not search the disk
			' again.
			If DiccionarioCargado.Key <> Idioma.Codigo Then
				Dim Contenido As String = String.Empty
				If My.Computer.FileSystem.DirectoryExists(RutaDiccionarios) Then
					For Each Archivo As String In My.Computer.FileSystem.GetFiles(RutaDiccionarios, SearchOption.SearchAllSubDirectories, Idioma.Codigo & ".po")
						Contenido = My.Computer.FileSystem.ReadAllText(Archivo)
						Exit For
					Next
				End If
				DiccionarioCargado = New KeyValuePair(Of String, String)(Idioma.Codigo, Contenido)
			End If

			Return DiccionarioCargado.Value
		End Function

		Public Function __Traducir(ByVal Cadena As String) As String
			' With no language in use, the overload taking a Traductor_Idioma returns Cadena
			' unchanged.
			Return __Traducir(Cadena, GestorTraducciones.IdiomaEnUso)
		End Function

		Public Function __Traducir(ByVal Cadena As String, ByVal CodigoIdioma As String) As String
			Return __Traducir(Cadena, Traductor_Idioma.ObtenerIdiomaPorCodigo(CodigoIdioma))
		End Function

		Public Function __Traducir(ByVal Cadena As String, ByVal Idioma As Traductor_Idioma) As String
			If Idioma Is Nothing Then Return Cadena
			' Cadena must not be Nothing, because Trim is called before the Try.
			If String.IsNullOrEmpty(Cadena.Trim) Then Return Cadena

			Dim Resultado As String
			Try
				' Matching is exact and ordinal, so the text must appear in the msgid exactly as
				' given, and the msgstr must start on the next line.
				Dim Identificador As String = String.Format("msgid ""{0}""{1}msgstr """, Cadena, Environment.NewLine)
				Dim Iniciar As Integer = ObtenerContenidoTraduccion(Idioma).IndexOf(Identificador, StringComparison.Ordinal)
				Dim Terminar As String = Environment.NewLine

				'Verifica si no encontró la cadena anterior (falló la búsqueda) aparentemente es porque
				'en algunos diccionarios los saltos de línea no contienen RC y LF (que supongo de alguna
				'herramienta como transifex o pootle comprueben).  Si falla la primera búsqueda entonces
				'realizará una búsqueda por un LF();
				If Iniciar = -1 Then
					Terminar = vbLf
					Identificador = String.Format("msgid ""{0}""{1}msgstr """, Cadena, vbLf)
					Iniciar = ObtenerContenidoTraduccion(Idioma).IndexOf(Identificador, StringComparison.Ordinal)

				End If


				'Si no encontró la cadena original, entonces el texto no existe en el diccionario seleccionado
				'retorna el texto original tal como fue suministrado
				If Iniciar = -1 Then
					Return Cadena
				End If

				' Trace for the entry msgid "Aceptar" + CRLF + msgstr "OK" + CRLF. Iniciar moves
				' to the "O" and Finalizar is the CR after the closing quote. The length Finalizar
				' - Iniciar - 1 drops that quote, giving "OK". An empty msgstr "" gives an empty
				' string. Only that line is returned, with its text exactly as written in the
				' file.
				Iniciar += Identificador.Length
				' If no line break follows, Finalizar is -1, Substring throws, and the Catch
				' returns the original text.
				Dim Finalizar As Integer = ObtenerContenidoTraduccion(Idioma).IndexOf(Terminar, Iniciar, StringComparison.Ordinal)
				Resultado = ObtenerContenidoTraduccion(Idioma).Substring(Iniciar, Finalizar - Iniciar - 1)

			Catch ex As Exception
				'Excepción en búsqueda
				Resultado = Cadena
			End Try

			Return Resultado
		End Function

		Public Sub __TraducirFormulario(ByRef Formulario As Form)
			' The form's Name becomes the first segment of every key below it.
			__TraducirObjetos(Formulario, IdiomaEnUso, Formulario.Name)
		End Sub


		Public Sub __TraducirFormulario(ByRef Formulario As Form, ByVal CodigoIdioma As String)
			__TraducirObjetos(Formulario, Traductor_Idioma.ObtenerIdiomaPorCodigo(CodigoIdioma), Formulario.Name)
		End Sub

		Public Sub __TraducirFormulario(ByRef Formulario As Form, ByVal Idioma As Traductor_Idioma)
			__TraducirObjetos(Formulario, Idioma, Formulario.Name)
		End Sub

		Public Sub __TraducirObjetos(ByVal Objeto As Object, ByVal NombreFormulario As String)
			__TraducirObjetos(Objeto, IdiomaEnUso, NombreFormulario)
		End Sub

		Public Sub __TraducirObjetos(ByVal Objeto As Object, ByVal CodigoIdioma As String, ByVal NombreFormulario As String)
			__TraducirObjetos(Objeto, Traductor_Idioma.ObtenerIdiomaPorCodigo(CodigoIdioma), NombreFormulario)
		End Sub

		Public Sub __TraducirObjetos(ByVal Objeto As Object, ByVal Idioma As Traductor_Idioma, ByVal NombreFormulario As String)
			' Applies only to a Form that has translateThis; a False value skips the whole form,
			' children included.
			If TypeOf (Objeto) Is Form AndAlso tienePropiedad(Objeto, "translateThis") Then
				If CallByName(Objeto, "translateThis", CallType.Get) = False Then
					Exit Sub
				End If

			End If

			' Input controls, their children and the Krypton ribbon combo box, matched by type
			' name ignoring case, are left untouched.
			If TypeOf (Objeto) Is TextBox Then Exit Sub
			If TypeOf (Objeto) Is ComboBox Then Exit Sub
			If TypeOf (Objeto) Is RichTextBox Then Exit Sub
			If TypeOf (Objeto) Is DateTimePicker Then Exit Sub
			If Objeto.GetType IsNot Nothing _
				AndAlso String.Equals(Objeto.GetType.ToString, "ComponentFactory.Krypton.Ribbon.KryptonRibbonGroupComboBox", StringComparison.OrdinalIgnoreCase) Then _
				Exit Sub

			Me.GuardarDatosObjeto(Objeto, NombreFormulario)

			Dim Identificador As String = ObtenerIdentificadorObjeto(Objeto)
			Identificador = String.Format("{0}.{1}", NombreFormulario, Identificador)

			Dim PropiedadBusqueda As String
			For Each PropiedadBusqueda In Propiedades
				If Not tienePropiedad(Objeto, PropiedadBusqueda) Then Continue For

				Dim IdentificadorPropiedad As String
				Dim ValorCadena As String
				Dim ValorTraducido As String

				ValorCadena = CStr(ObtenerValorPropiedad(Objeto, PropiedadBusqueda))
				If String.IsNullOrEmpty(ValorCadena.Trim) Then Continue For
				IdentificadorPropiedad = String.Format("{0}.{1}", Identificador, PropiedadBusqueda)
				If Not TextosBase.ContainsKey(IdentificadorPropiedad) Then
					TextosBase.Add(IdentificadorPropiedad, ValorCadena)
				End If
				' The text to translate is always the recorded original, not the value currently
				' shown.
				ValorCadena = TextosBase(IdentificadorPropiedad)

				ValorTraducido = __Traducir(ValorCadena, Idioma)

				FijarValorPropiedad(Objeto, PropiedadBusqueda, ValorTraducido)

			Next

			Dim PropiedadesHijoColeccion As String
			For Each PropiedadesHijoColeccion In PropiedadesHijosColecciones

				If Not tienePropiedad(Objeto, PropiedadesHijoColeccion) Then Continue For

				If CallByName(Objeto, PropiedadesHijoColeccion, CallType.Get) Is Nothing Then Continue For

				For Each ValorPropiedad As Object In CType(CallByName(Objeto, PropiedadesHijoColeccion, CallType.Get), IEnumerable)
					' Children receive the parent's full path as their form name, so keys nest as
					' "FrmMain.panel1.btnOk.Text".
					__TraducirObjetos(ValorPropiedad, Idioma, Identificador)
				Next

			Next

			Dim PropiedadesHijo As String

			For Each PropiedadesHijo In PropiedadesHijosObjetos
				If Not tienePropiedad(Objeto, PropiedadesHijo) Then Continue For

				If CallByName(Objeto, PropiedadesHijo, CallType.Get) Is Nothing Then Continue For

				' A single child object, such as a ContextMenuStrip, is translated under the same
				' path as collection children.
				__TraducirObjetos(CallByName(Objeto, PropiedadesHijo, CallType.Get), Idioma, Identificador)

			Next

		End Sub

		''' <summary>
		''' Comparer for List.Sort. Nothing sorts before any language, and two Nothing entries are
		''' equal. Otherwise Nombre is compared ordinally ignoring case, so "english" comes before
		''' "Español" because "n" precedes "s".
		''' </summary>
		Private Shared Function OrdenarDiccionarios(ByVal elementA As Traductor_Idioma, ByVal elementB As Traductor_Idioma) As Integer
			If elementA IsNot Nothing Then
				If elementB IsNot Nothing Then
					Return String.Compare(elementA.Nombre, elementB.Nombre, StringComparison.OrdinalIgnoreCase)
				Else
					Return 1
				End If
			ElseIf elementB IsNot Nothing Then
				Return -1
			Else
				Return 0
			End If

		End Function
#End Region

	End Class
End Namespace
