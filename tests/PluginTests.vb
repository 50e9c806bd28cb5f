''' <summary>
''' The jobs of the plug-in as the host runs them: listing, activation, export and stop.
''' </summary>
Public Class PluginTests

    <Fact>
    Public Sub Host_lists_the_plugin()
        Dim oPlugin As IDirectPlanningPlugin = New claPlugin_Dranozo02
        Assert.Equal("1E04CAB7-DE6F-4970-AA53-E08333A92340", oPlugin.GUID)
        Assert.Equal("Quantités produites", oPlugin.Libelle)
        Assert.Equal("Retourne les quantités à produire par machine et par jour dans un fichier", oPlugin.Description)
        Assert.Equal("1.0.2", oPlugin.Version)
        Assert.Equal(eTypePlugin.eTypePlugin_Export_Unique, oPlugin.TypePlugin)
        Assert.Equal(eTypeDeclencheurPlugin.eTypeDeclencheurPlugin_Manuel, oPlugin.Declencheur)
        Assert.Equal(3600, oPlugin.Delai_Execution_Maximum)
    End Sub

    <Fact>
    Public Sub Activation_checks_the_folder_and_appends_xlsx()
        Dim l_Repertoire As String = Nouveau_Repertoire()
        Dim oPlugin As IDirectPlanningPlugin = New claPlugin_Dranozo02
        ' The name "production" is expected back as "production.xlsx", with the folder unchanged.
        oPlugin.Initialiser(Configuration(l_Repertoire, "production"))
        Assert.Equal("", oPlugin.Message)
        Assert.Contains("<Nom_Fichier>production.xlsx</Nom_Fichier>", oPlugin.Configuration)
        Assert.Contains("<Repertoire_Sortie>" & l_Repertoire & "</Repertoire_Sortie>", oPlugin.Configuration)
        ' Activation leaves the folder empty: whatever check it makes there writes no file that
        ' remains.
        Assert.Empty(Directory.GetFiles(l_Repertoire))
    End Sub

    ''' <summary>
    ''' Each case gives a folder, a file name and the exact message, double spaces included. The
    ''' cases are an empty folder, a folder that does not exist, a blank name and a name containing
    ''' '/'.
    ''' </summary>
    <Theory>
    <InlineData("", "export", "Le répertoire n'est pas renseigné.  Veuillez choisir un chemin valide.")>
    <InlineData("/nulle/part", "export", "Ce répertoire n'existe pas.  Veuillez choisir un chemin valide.")>
    <InlineData(Nothing, " ", "Veuillez renseigner le nom du fichier")>
    <InlineData(Nothing, "a/b", "Le nom du fichier contient des caractères non autorisés")>
    Public Sub Activation_says_why_the_settings_fail(p_Repertoire As String, p_Nom As String, p_Message As String)
        ' Nothing stands for a new folder, which can be written.
        Dim oPlugin As New claPlugin_Dranozo02
        oPlugin.Initialiser(Configuration(If(p_Repertoire, Nouveau_Repertoire()), p_Nom))
        Assert.Equal(p_Message, oPlugin.Message)
    End Sub

    <Fact>
    Public Sub Activation_with_unreadable_settings_says_so()
        Dim oPlugin As New claPlugin_Dranozo02
        ' Malformed XML reports the load error, while empty text is expected to load and then fail
        ' on the empty folder.
        oPlugin.Initialiser("<pas du XML")
        Assert.StartsWith("Erreur chargement configuration : ", oPlugin.Message)
        oPlugin.Initialiser("")
        Assert.Equal("Le répertoire n'est pas renseigné.  Veuillez choisir un chemin valide.", oPlugin.Message)
    End Sub

    <Fact>
    Public Sub Export_writes_a_row_per_date_and_shift()
        Dim oPlugin As claPlugin_Dranozo02 = Plugin_Active()
        Dim l_D As String = Jour(Demain)
        ' Task 1 has setup from 06:00 to 07:00 and runs from 07:00 to 15:00, 480 minutes. The
        ' morning shift ends at 14:00, so 420 run minutes fall in Matin and 60 in Après-Midi.
        Dim l_Lignes As List(Of String) = Exporter(oPlugin,
            Tache(1, Ressource("M2", 0, 1440), Demain.AddHours(6), Demain.AddHours(7), Demain.AddHours(15), 480, 100),
            Tache(2, Ressource("M1", 0, 1440), Demain.AddHours(8), Demain.AddHours(8), Demain.AddHours(10), 120, 100))
        Assert.Equal("Le fichier d'export a été créé.", oPlugin.Message)
        ' Sorted by resource; setup then run minutes; 100 / 480 * 420 = 87.5 and * 60 = 12.5 round to even.
        Assert.Equal({
            "M1;" & l_D & ";Matin;2;OF2;0;120;100;Famille;ART2;Article 2;Client",
            "M2;" & l_D & ";Matin;1;OF1;60;420;88;Famille;ART1;Article 1;Client",
            "M2;" & l_D & ";Après-Midi;1;OF1;0;60;12;Famille;ART1;Article 1;Client"}, l_Lignes)
        ' The window starts on this week's Monday and ends four weeks, 28 days, after today, as
        ' set by the test settings.
        Assert.Equal(Lundi_De_Cette_Semaine(), oPlugin.DateLimiteMin)
        Assert.Equal(Today.AddDays(28), oPlugin.DateLimiteMax)
        ' The temporary file next to the final one is gone after a successful export.
        Assert.False(File.Exists(Path.Combine(Path.GetDirectoryName(Fichier_Final(oPlugin)), "Temp-export.xlsx")))
    End Sub

    Private Shared Function Lundi_De_Cette_Semaine() As Date
        ' (DayOfWeek + 6) Mod 7 counts the days since Monday: Sunday (0) gives 6, and Monday (1)
        ' gives 0.
        Return Today.AddDays(-((Today.DayOfWeek + 6) Mod 7))
    End Function

    <Fact>
    Public Sub Night_shift_across_midnight_is_booked_under_the_day_it_starts()
        ' The task runs from 21:00 to 03:00 the next day, 360 minutes at one unit a minute. The
        ' hour to 22:00 falls in Après-Midi and the 300 minutes after it in Nuit, and both rows
        ' are dated tomorrow.
        Dim l_Lignes As List(Of String) = Exporter(Plugin_Active(),
            Tache(1, Ressource("M1", 0, 1440), Demain.AddHours(21), Demain.AddHours(21), Demain.AddHours(27), 360, 360))
        Assert.Equal({
            "M1;" & Jour(Demain) & ";Après-Midi;1;OF1;0;60;60;Famille;ART1;Article 1;Client",
            "M1;" & Jour(Demain) & ";Nuit;1;OF1;0;300;300;Famille;ART1;Article 1;Client"}, l_Lignes)
    End Sub

    <Fact>
    Public Sub Calendar_gaps_are_not_counted()
        ' The resource does not work from 12:00 to 13:00; setup runs 07:00 to 08:00.
        Dim l_Lignes As List(Of String) = Exporter(Plugin_Active(),
            Tache(1, Ressource("M1", 0, 720, 780, 1440), Demain.AddHours(7), Demain.AddHours(8), Demain.AddHours(16), 420, 420))
        ' The run from 08:00 to 16:00 is 480 minutes less the one-hour gap, which makes the 420
        ' planned. Of these, 300 fall in Matin up to 14:00 and 120 fall after.
        Assert.Equal({
            "M1;" & Jour(Demain) & ";Matin;1;OF1;60;300;300;Famille;ART1;Article 1;Client",
            "M1;" & Jour(Demain) & ";Après-Midi;1;OF1;0;120;120;Famille;ART1;Article 1;Client"}, l_Lignes)
    End Sub

    <Fact>
    Public Sub Export_keeps_planned_unfinished_tasks_of_the_window()
        Dim oRessource As claAppRessource = Ressource("M1", 0, 1440)
        Dim l_Lundi As Date = Lundi_De_Cette_Semaine()
        Dim oNonPlanifiee As Tache = Tache(1, oRessource, Demain.AddHours(8), Demain.AddHours(8), Demain.AddHours(9), 60, 60)
        oNonPlanifiee.Tache_Planifiee = False
        Dim oTerminee As Tache = Tache(2, oRessource, Demain.AddHours(8), Demain.AddHours(8), Demain.AddHours(9), 60, 60)
        oTerminee.Tache_Terminee = True
        ' This task ends exactly at this Monday's midnight, so it only touches the window and is
        ' left out.
        Dim oAvant As Tache = Tache(3, oRessource, l_Lundi.AddHours(-20), l_Lundi.AddHours(-20), l_Lundi, 60, 60)
        ' This one starts exactly on DateLimiteMax and is left out as well.
        Dim oApres As Tache = Tache(4, oRessource, Today.AddDays(28), Today.AddDays(28), Today.AddDays(28).AddHours(9), 60, 60)
        Dim oPlugin As claPlugin_Dranozo02 = Plugin_Active()
        Assert.Empty(Exporter(oPlugin, oNonPlanifiee, oTerminee, oAvant, oApres))
        Assert.Equal("Aucune tâche ne correspond aux critères de sélection. Le fichier d'export n'a pas été créé.", oPlugin.Message)

        ' A task that overlaps the window's first day is kept whole.
        Dim oAcheval As Tache = Tache(5, oRessource, l_Lundi.AddHours(-1), l_Lundi.AddHours(-1), l_Lundi.AddHours(7), 480, 480)
        ' From Sunday 23:00 to Monday 07:00, the 420 minutes up to 06:00 go to Nuit under Sunday,
        ' a day outside the window, and the last 60 go to Matin. The finished task, passed again,
        ' is still dropped by the same plug-in.
        Assert.Equal({
            "M1;" & Jour(l_Lundi.AddDays(-1)) & ";Nuit;5;OF5;0;420;420;Famille;ART5;Article 5;Client",
            "M1;" & Jour(l_Lundi) & ";Matin;5;OF5;0;60;60;Famille;ART5;Article 5;Client"}, Exporter(oPlugin, oTerminee, oAcheval))
    End Sub

    <Fact>
    Public Sub Export_replaces_an_older_file()
        Dim l_Repertoire As String = Nouveau_Repertoire()
        ' This file is not an .xlsx, yet the export still replaces it.
        File.WriteAllText(Path.Combine(l_Repertoire, "export.xlsx"), "ancien")
        Dim oPlugin As claPlugin_Dranozo02 = Plugin_Active(l_Repertoire)
        Assert.Single(Exporter(oPlugin, Tache(1, Ressource("M1", 0, 1440), Demain.AddHours(8), Demain.AddHours(8), Demain.AddHours(9), 60, 60)))
        Assert.Equal("Le fichier d'export a été créé.", oPlugin.Message)
        ' Only the final file remains, with no temporary one beside it.
        Assert.Equal({Path.Combine(l_Repertoire, "export.xlsx")}, Directory.GetFiles(l_Repertoire))

        ' When the temporary file can't be saved, the error is reported and the older file stays.
        Directory.CreateDirectory(Path.Combine(l_Repertoire, "Temp-export.xlsx"))
        ' The single row read back comes from the first export, which shows the older file was
        ' kept.
        Assert.Single(Exporter(oPlugin, Tache(2, Ressource("M1", 0, 1440), Demain.AddHours(8), Demain.AddHours(8), Demain.AddHours(9), 60, 60)))
        Assert.StartsWith("[Traitement - SaveAs] ", oPlugin.Message)
    End Sub

    ''' <summary>A resource through which the host asks the plug-in to stop during the export.</summary>
    Private Class RessourceQuiArrete
        Inherits claAppRessource
        ''' <summary>
        ''' The test sets this field before the export; it names the plug-in to stop.
        ''' </summary>
        Public Plugin As IDirectPlanningPlugin

        Public Overrides Function getPlageHoraireJour(p_Date As Date) As List(Of claAppIntervalCalendrier)
            ' The stop is asked from inside the export, on its first calendar lookup, before the
            ' intervals are returned.
            Plugin.Arreter_Traitement(True)
            Return MyBase.getPlageHoraireJour(p_Date)
        End Function
    End Class

    <Fact>
    Public Sub Stop_during_export_leaves_no_file()
        Dim l_Repertoire As String = Nouveau_Repertoire()
        Dim oPlugin As claPlugin_Dranozo02 = Plugin_Active(l_Repertoire)
        Dim oRessource As New RessourceQuiArrete With {.Code = "M1", .Plugin = oPlugin}
        Remplir_Calendrier(oRessource, {0, 1440})
        Assert.Empty(Exporter(oPlugin,
            Tache(1, oRessource, Demain.AddHours(8), Demain.AddHours(8), Demain.AddHours(9), 60, 60),
            Tache(2, oRessource, Demain.AddHours(9), Demain.AddHours(9), Demain.AddHours(10), 60, 60)))
        Assert.Equal("Le traitement a été interrompu. Le fichier d'export n'a pas été créé.", oPlugin.Message)
        ' Neither a final file nor a temporary file is left in the folder.
        Assert.Empty(Directory.GetFiles(l_Repertoire))
    End Sub

End Class
