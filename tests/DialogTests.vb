''' <summary>
''' The settings dialog as the host runs it: Creer_Formulaire_ConfigForm, Configurer, Afficher,
''' Configuration, Supprimer. It needs an X display.
''' </summary>
Public Class DialogTests

    ''' <summary>
    ''' Finds a control by name among the form's direct children only, then casts it; the dialog
    ''' object must be a Form.
    ''' </summary>
    Private Shared Function Controle(Of T As Control)(p_Formulaire As IDirectPlanningPluginForm, p_Nom As String) As T
        Return DirectCast(DirectCast(p_Formulaire, Form).Controls(p_Nom), T)
    End Function

    ''' <summary>Shows the dialog, and once shown lets p_Action fill it and click a button.</summary>
    Private Shared Function Afficher(p_Formulaire As IDirectPlanningPluginForm, p_Action As Action) As DialogResult
        ' The action is hooked to Shown before Afficher is called, so it runs once the dialog is
        ' displayed and can end it by clicking one of its buttons.
        AddHandler DirectCast(p_Formulaire, Form).Shown, Sub() p_Action()
        Return p_Formulaire.Afficher()
    End Function

    <Fact>
    Public Sub Configurer_fills_the_fields()
        Dim oFormulaire As IDirectPlanningPluginForm = New claPlugin_Dranozo02().Creer_Formulaire_ConfigForm(Nothing)
        ' In minutes after midnight, 390 is 06:30 and 1290 is 21:30, the times checked below.
        oFormulaire.Configurer(New CalreVo.Kernel.claXmlStream().Serialiser(New claXMLConfigPlugin_Dranozo02 With {
            .Repertoire_Sortie = "/srv/exports", .Nom_Fichier = "prod.xlsx", .NbSemainesExport = 3, .DebutFactionMatin = 390, .DebutFactionApresMidi = 840, .DebutFactionNuit = 1290}))
        Assert.Equal("Configuration du Plugin : Quantités produites", DirectCast(oFormulaire, Form).Text)
        Assert.Equal("Retourne les quantités à produire par machine et par jour dans un fichier", Controle(Of Label)(oFormulaire, "lbl_Description").Text)
        Assert.Equal("/srv/exports", Controle(Of VSTextBox)(oFormulaire, "txt_Repertoire").BoxText)
        Assert.Equal("prod.xlsx", Controle(Of VSTextBox)(oFormulaire, "txt_Nom_Fichier").BoxText)
        ' Value is a Decimal, hence 3D.
        Assert.Equal(3D, Controle(Of VSTextBox)(oFormulaire, "txt_NbSemainesExport").Value)
        Assert.Equal("06:30", Controle(Of VSDateTimeBox)(oFormulaire, "txt_HeureDebutFactionMatin").BoxDate.ToString("HH:mm"))
        Assert.Equal("21:30", Controle(Of VSDateTimeBox)(oFormulaire, "txt_HeureDebutFactionNuit").BoxDate.ToString("HH:mm"))
        oFormulaire.Supprimer()

        ' Settings that can't be read open with the defaults.
        oFormulaire = New claPlugin_Dranozo02().Creer_Formulaire_ConfigForm(Nothing)
        ' Empty text is not settings XML, so the fields take the defaults: 40 weeks, and 14:00
        ' (840 minutes) for the afternoon.
        oFormulaire.Configurer("")
        Assert.Equal(40D, Controle(Of VSTextBox)(oFormulaire, "txt_NbSemainesExport").Value)
        Assert.Equal("14:00", Controle(Of VSDateTimeBox)(oFormulaire, "txt_HeureDebutFactionApresMidi").BoxDate.ToString("HH:mm"))
        oFormulaire.Supprimer()
    End Sub

    <Fact>
    Public Sub OK_with_a_good_folder_gives_the_new_settings()
        ' This folder exists, so the checks behind the OK button can pass.
        Dim l_Repertoire As String = Nouveau_Repertoire()
        Dim oFormulaire As IDirectPlanningPluginForm = New claPlugin_Dranozo02().Creer_Formulaire_ConfigForm(Nothing)
        oFormulaire.Configurer("")
        Dim l_Resultat As DialogResult = Afficher(oFormulaire, Sub()
                                                                    Controle(Of VSTextBox)(oFormulaire, "txt_Repertoire").BoxText = l_Repertoire
                                                                    Controle(Of VSTextBox)(oFormulaire, "txt_Nom_Fichier").BoxText = "prod"
                                                                    ' Button1 acts as OK here; Button2 acts as Cancel in
                                                                    ' the next test.
                                                                    Controle(Of Button)(oFormulaire, "Button1").PerformClick()
                                                                End Sub)
        Assert.Equal(DialogResult.OK, l_Resultat)
        ' The folder is kept in its UNC form, which the export then uses.
        Dim oPlugin As New claPlugin_Dranozo02
        ' A fresh plug-in activated with the dialog's result gives no message, which shows the
        ' saved settings are usable for an export.
        oPlugin.Initialiser(oFormulaire.Configuration)
        Assert.Equal("", oPlugin.Message)
        ' For a temporary path such as /tmp/dranozo-x, the UNC conversion drops empty parts and
        ' prefixes //, giving //tmp/dranozo-x. That equals "/" followed by the path.
        Assert.Contains("<Repertoire_Sortie>/" & l_Repertoire & "</Repertoire_Sortie>", oFormulaire.Configuration)
        ' The name typed as "prod" comes back with .xlsx appended.
        Assert.Contains("<Nom_Fichier>prod.xlsx</Nom_Fichier>", oFormulaire.Configuration)
        oFormulaire.Supprimer()
    End Sub

    <Fact>
    Public Sub Cancel_keeps_the_given_settings()
        Dim oFormulaire As IDirectPlanningPluginForm = New claPlugin_Dranozo02().Creer_Formulaire_ConfigForm(Nothing)
        ' This is not settings XML on purpose: after Cancel, Configuration must be this exact
        ' text, not a re-serialised form.
        oFormulaire.Configurer("<ancien/>")
        Dim l_Resultat As DialogResult = Afficher(oFormulaire, Sub()
                                                                    ' This edit is made before Cancel and must not reach
                                                                    ' Configuration.
                                                                    Controle(Of VSTextBox)(oFormulaire, "txt_Repertoire").BoxText = Nouveau_Repertoire()
                                                                    Controle(Of Button)(oFormulaire, "Button2").PerformClick()
                                                                End Sub)
        Assert.Equal(DialogResult.Cancel, l_Resultat)
        Assert.Equal("<ancien/>", oFormulaire.Configuration)
        oFormulaire.Supprimer()
    End Sub

End Class
