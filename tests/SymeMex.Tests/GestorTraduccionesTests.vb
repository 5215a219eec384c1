Imports System.Threading
Imports SymeMex.Sytaza.Traductor

Public Class GestorTraduccionesTests

    <Fact>
    Public Sub TraducirUsesTheDictionaryOrGivesTheTextBack()
        Dim Gestor As GestorTraducciones = GestorTraducciones.Instancia
        ' The key is the Spanish text, and the text for the current language comes back; the
        ' language is passed in here.
        Assert.Equal("Num Lock is on", Gestor.__Traducir("Bloq Num está activado", "en-US"))
        ' Keys keep the mnemonic ampersand, and the English value places its own, here before the
        ' x.
        Assert.Equal("E&xit", Gestor.__Traducir("&Salir", "en-US"))
        ' A text missing from the dictionary comes back unchanged rather than empty or Nothing.
        Assert.Equal("Sin traducción", Gestor.__Traducir("Sin traducción", "en-US"))
        Assert.Equal("", Gestor.__Traducir("", "en-US"))
    End Sub

    <Fact>
    Public Sub FormAndTrayMenuAreTranslatedAndBackFromTheBaseTexts()
        ' Using disposes the form even when an assertion fails, so its timer and tray icon do not
        ' outlive the test.
        Using Formulario As New frmPrincipal()
            Formulario.Show()
            ' The tray menu items are looked up by their Name keys, so these checks do not depend
            ' on the order of the items.
            Dim Menu As ToolStripItemCollection = Formulario.icono.ContextMenuStrip.Items

            ' As the Load translates, then the next tick of the timer writes the status.
            GestorTraducciones.IdiomaEnUso = Traductor_Idioma.ObtenerIdiomaPorCodigo("en-US")
            ' The form and its tray icon are translated separately, and the icon's items are found
            ' under the form's name.
            GestorTraducciones.Instancia.__TraducirFormulario(Formulario)
            GestorTraducciones.Instancia.__TraducirObjetos(Formulario.icono, Formulario.Name)
            ' The status label is written by the timer, not by the translation, so the test polls
            ' for up to five seconds.
            frmPrincipalTests.Esperar(Function() Formulario.lblEstado.Text = "Num Lock is on", 5000)
            Assert.Equal("Num Lock is on", Formulario.lblEstado.Text)
            Assert.Equal("Turn off", Formulario.btnActivar.Text)
            Assert.Equal("Keep on", Formulario.chkEvitarCambios.Text)
            ' Collections are compared element by element, in the order Minimize, Restore, Exit.
            Assert.Equal({"&Minimize", "&Restore", "E&xit"}, {Menu("mnuMinimizar").Text, Menu("mnuRestaurar").Text, Menu("mnuSalir").Text})

            ' es-ES has no dictionary: only the base texts bring the Spanish back.
            GestorTraducciones.IdiomaEnUso = Traductor_Idioma.ObtenerIdiomaPorCodigo("es-ES")
            ' Translating to es-ES can only restore the Spanish if the manager kept each control's
            ' first text, because no Spanish dictionary exists to map the English back.
            GestorTraducciones.Instancia.__TraducirFormulario(Formulario)
            GestorTraducciones.Instancia.__TraducirObjetos(Formulario.icono, Formulario.Name)
            Assert.Equal("Mantener activo", Formulario.chkEvitarCambios.Text)
            Assert.Equal({"&Minimizar", "&Restaurar", "&Salir"}, {Menu("mnuMinimizar").Text, Menu("mnuRestaurar").Text, Menu("mnuSalir").Text})
        End Using
    End Sub

    <Fact>
    Public Sub DiccionariosDisponiblesListsEnglishAndSpanishOrSpanishAloneWithNoFolder()
        Dim Codigos As New List(Of String)
        ' The expected order is en-US then es-ES, so the list must come out in this order.
        For Each Idioma As Traductor_Idioma In GestorTraducciones.Instancia.DiccionariosDisponibles
            Codigos.Add(Idioma.Codigo)
        Next
        Assert.Equal({"en-US", "es-ES"}, Codigos)

        ' The dictionaries are looked for in a Languages folder beside the assembly that holds
        ' frmPrincipal.
        Dim Carpeta As String = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(frmPrincipal).Assembly.Location), "Languages")
        ' Moving the folder aside leaves only es-ES, which needs no file; the Finally moves it
        ' back so later tests still find the dictionaries.
        IO.Directory.Move(Carpeta, Carpeta & ".aparte")
        Try
            ' Single throws unless exactly one language is listed, so this also proves that en-US
            ' has dropped out.
            Assert.Equal("es-ES", GestorTraducciones.Instancia.DiccionariosDisponibles.Single().Codigo)
        Finally
            IO.Directory.Move(Carpeta & ".aparte", Carpeta)
        End Try
    End Sub

    <Fact>
    Public Sub IdiomaEnUsoRaisesIdiomaCambiadoOnlyOnAChange()
        Dim Avisos As New List(Of String)
        Dim Manejador As GestorTraducciones.IdiomaCambiadoEventHandler = Sub(Idioma) Avisos.Add(Idioma.Codigo)
        ' The language is set to es-ES before the handler is attached, so the test starts from a
        ' known state and this assignment is not recorded.
        GestorTraducciones.IdiomaEnUso = Traductor_Idioma.ObtenerIdiomaPorCodigo("es-ES")
        AddHandler GestorTraducciones.IdiomaCambiado, Manejador
        Try
            GestorTraducciones.IdiomaEnUso = Traductor_Idioma.ObtenerIdiomaPorCodigo("en-US")
            ' Setting the language also sets the thread's culture, not just the dictionary in use.
            Assert.Equal("en-US", Thread.CurrentThread.CurrentCulture.Name)
            ' Setting the current language again raises no event, so Avisos ends with two codes,
            ' not three.
            GestorTraducciones.IdiomaEnUso = Traductor_Idioma.ObtenerIdiomaPorCodigo("en-US")
            GestorTraducciones.IdiomaEnUso = Traductor_Idioma.ObtenerIdiomaPorCodigo("es-ES")
            Assert.Equal({"en-US", "es-ES"}, Avisos)
            Assert.Equal("es-ES", Thread.CurrentThread.CurrentUICulture.Name)
        Finally
            RemoveHandler GestorTraducciones.IdiomaCambiado, Manejador
        End Try
    End Sub

End Class
