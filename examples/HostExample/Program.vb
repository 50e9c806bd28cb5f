''' <summary>
''' Runs the plug-in as the host program does: lists it, then "configure SETTINGS.xml" shows its
''' settings dialog, and "export SETTINGS.xml TASKS.txt" activates it and exports the tasks.
''' </summary>
Module Program

    ''' <summary>
    ''' Prints the plug-in's identity on every run, before the arguments are looked at. It returns 0
    ''' after configure or an export, 1 when activation leaves a message, and 2 for any other
    ''' argument list, including a right verb with the wrong count.
    ''' </summary>
    Function Main(args As String()) As Integer
        Dim oPlugin As IDirectPlanningPlugin = New claPlugin_Dranozo02
        Console.WriteLine(oPlugin.Libelle & " - " & oPlugin.Description)
        Console.WriteLine("Version " & oPlugin.Version & ", GUID " & oPlugin.GUID)
        Console.WriteLine(oPlugin.TypePlugin.ToString & ", " & oPlugin.Declencheur.ToString & ", " & oPlugin.Delai_Execution_Maximum & " s au plus")

        ' The settings file may be missing: Lire then passes empty text, and the dialog opens with
        ' its default settings.
        If args.Length = 2 AndAlso args(0) = "configure" Then
            Dim oFormulaire As IDirectPlanningPluginForm = oPlugin.Creer_Formulaire_ConfigForm(Nothing)
            oFormulaire.Configurer(Lire(args(1)))
            ' Only OK rewrites the file, and Supprimer comes after Configuration has been read;
            ' any other result leaves the file as it was.
            If oFormulaire.Afficher() = DialogResult.OK Then File.WriteAllText(args(1), oFormulaire.Configuration)
            oFormulaire.Supprimer()
            Return 0
        End If

        If args.Length = 3 AndAlso args(0) = "export" Then
            ' Activation must come before Demarrer_Traitement. A non-empty Message here counts as
            ' failure, so no tasks are read and nothing is exported.
            oPlugin.Initialiser(Lire(args(1)))
            If oPlugin.Message <> String.Empty Then
                Console.WriteLine(oPlugin.Message)
                Return 1
            End If
            Dim l_Taches As List(Of Tache) = Lire_Taches(args(2))
            ' This is registered before the export starts so that a Ctrl+C during
            ' Demarrer_Traitement reaches it. e.Cancel = True keeps the process alive, and the
            ' plug-in is asked for an immediate stop instead; Main then still prints its Message.
            AddHandler Console.CancelKeyPress, Sub(sender, e)
                                                   e.Cancel = True
                                                   oPlugin.Arreter_Traitement(True)
                                               End Sub
            oPlugin.Demarrer_Traitement(l_Taches)
            Console.WriteLine(oPlugin.Message)
            ' DirectCast throws InvalidCastException for a plug-in without
            ' IDirectPlanningPlugin_V2; the window dates are read after the export.
            Dim oPluginV2 As IDirectPlanningPlugin_V2 = DirectCast(oPlugin, IDirectPlanningPlugin_V2)
            Console.WriteLine("Du " & oPluginV2.DateLimiteMin.ToString("yyyy-MM-dd") & " au " & oPluginV2.DateLimiteMax.ToString("yyyy-MM-dd"))
            Return 0
        End If

        Console.WriteLine("Usage : HostExample.exe configure SETTINGS.xml | export SETTINGS.xml TASKS.txt")
        Return 2
    End Function

    ''' <summary>
    ''' A missing file gives empty text; an export activated with it fails with the message that the
    ''' folder is not given.
    ''' </summary>
    Private Function Lire(p_Fichier As String) As String
        Return If(File.Exists(p_Fichier), File.ReadAllText(p_Fichier), String.Empty)
    End Function

    ''' <summary>
    ''' Reads the tasks file (see README): RESSOURCE lines give a resource's working intervals on
    ''' some days of the week, TACHE lines the tasks; # starts a comment.
    ''' </summary>
    Private Function Lire_Taches(p_Fichier As String) As List(Of Tache)
        ' There is one object per resource code, shared by RESSOURCE and TACHE lines, so a task
        ' line may come before its resource's line and still get that calendar.
        Dim l_Ressources As New Dictionary(Of String, claAppRessource)
        Dim l_Taches As New List(Of Tache)
        For Each l_Ligne As String In File.ReadAllLines(p_Fichier)
            ' Fields are split on ';' with no quoting. Lines whose first field is neither keyword,
            ' such as comments and blank lines, are skipped; a keyword line with too few fields
            ' throws.
            Dim c As String() = l_Ligne.Split(";"c)
            If c(0) = "RESSOURCE" Then
                Dim oRessource As claAppRessource = Ressource(l_Ressources, c(1))
                ' Example: RESSOURCE;M1;1,7;06:00-12:00,13:00-22:00 gives Monday and Sunday (7 Mod
                ' 7 is 0) the intervals 360-720 and 780-1320.
                For Each l_Jour As String In c(2).Split(","c)
                    Dim l_Plages As New List(Of claAppIntervalCalendrier)
                    For Each l_Plage As String In c(3).Split(","c)
                        Dim l_Heures As String() = l_Plage.Split("-"c)
                        l_Plages.Add(New claAppIntervalCalendrier With {.Debut = Minutes(l_Heures(0)), .Fin = Minutes(l_Heures(1)), .Travailler = True})
                    Next
                    ' A later line for the same day replaces that day's intervals rather than
                    ' adding to them.
                    oRessource.Calendrier(CType(CInt(l_Jour) Mod 7, DayOfWeek)) = l_Plages
                Next
            ElseIf c(0) = "TACHE" Then
                ' The columns after TACHE are: id, ERP id, resource code, three dates, planned
                ' minutes, quantity with a '.' decimal point, then the planned and finished flags,
                ' where only "1" means True.
                Dim oTache As New Tache With {
                    .Identifiant = CLng(c(1)), .Identifiant_ERP = c(2), .Code_Ressource = c(3), .Ressource = Ressource(l_Ressources, c(3)),
                    .Date_Debut_Tache = Horodatage(c(4)), .Date_Debut_Passage = Horodatage(c(5)), .Date_Fin_Tache = Horodatage(c(6)),
                    .Duree_Passage_Prevue = CInt(c(7)), .Quantite_Prevue = Double.Parse(c(8), CultureInfo.InvariantCulture),
                    .Tache_Planifiee = c(9) = "1", .Tache_Terminee = c(10) = "1"}
                ' Columns 11 to 14 give the article's code, label and configurable zones 1 and 2;
                ' the article is stored as entity 1.
                Dim oArticle As New EntiteTache With {.Code = c(11), .Libelle = c(12)}
                oArticle.Zone_Configurable(1) = c(13)
                oArticle.Zone_Configurable(2) = c(14)
                oTache.Entite(1) = oArticle
                l_Taches.Add(oTache)
            End If
        Next
        Return l_Taches
    End Function

    Private Function Ressource(p_Ressources As Dictionary(Of String, claAppRessource), p_Code As String) As claAppRessource
        If Not p_Ressources.ContainsKey(p_Code) Then p_Ressources(p_Code) = New claAppRessource With {.Code = p_Code}
        Return p_Ressources(p_Code)
    End Function

    Private Function Horodatage(p_Texte As String) As Date
        ' Any other layout, such as one with seconds, throws FormatException.
        Return Date.ParseExact(p_Texte, "yyyy-MM-dd HH:mm", CultureInfo.InvariantCulture)
    End Function

    ''' <summary>"HH:mm" as minutes after midnight; "24:00" is 1440.</summary>
    Private Function Minutes(p_Heure As String) As Integer
        Dim l_Parties As String() = p_Heure.Split(":"c)
        ' Example: "06:30" gives 6 * 60 + 30 = 390; no range is checked.
        Return CInt(l_Parties(0)) * 60 + CInt(l_Parties(1))
    End Function

End Module
