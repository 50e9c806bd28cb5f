<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the host's objects (resources, tasks), a settings XML on a new folder,
''' and the export read back from its .xlsx.
''' </summary>
Module Outils

    ''' <summary>
    ''' Tomorrow at midnight, fixed when the module is first used. Tasks dated on it fall inside the
    ''' export window, which starts on this week's Monday.
    ''' </summary>
    Public ReadOnly Demain As Date = Today.AddDays(1)

    Function Nouveau_Repertoire() As String
        ' Format "N" gives 32 hex digits with no hyphens, so each call makes a distinct, empty
        ' folder.
        Dim l_Repertoire As String = Path.Combine(Path.GetTempPath(), "dranozo-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(l_Repertoire)
        Return l_Repertoire
    End Function

    Function Configuration(p_Repertoire As String, Optional p_Nom As String = "export") As String
        ' The settings ask for four weeks, which is why the tests expect the export window to end
        ' 28 days after today.
        Return New CalreVo.Kernel.claXmlStream().Serialiser(New claXMLConfigPlugin_Dranozo02 With {.Repertoire_Sortie = p_Repertoire, .Nom_Fichier = p_Nom, .NbSemainesExport = 4})
    End Function

    ''' <summary>A resource whose calendar works p_Plages (start, end, start, end...) every day.</summary>
    Function Ressource(p_Code As String, ParamArray p_Plages As Integer()) As claAppRessource
        ' Example: Ressource("M1", 0, 720, 780, 1440) works from 00:00 to 12:00 and from 13:00 to
        ' 24:00 every day. An odd count of bounds throws on the missing end.
        Dim oRessource As New claAppRessource With {.Code = p_Code}
        Remplir_Calendrier(oRessource, p_Plages)
        Return oRessource
    End Function

    Sub Remplir_Calendrier(p_Ressource As claAppRessource, p_Plages As Integer())
        ' Every day of the week is filled, each with its own list.
        For Each l_Jour As DayOfWeek In [Enum].GetValues(GetType(DayOfWeek))
            Dim l_Liste As New List(Of claAppIntervalCalendrier)
            For i As Integer = 0 To p_Plages.Length - 1 Step 2
                l_Liste.Add(New claAppIntervalCalendrier With {.Debut = p_Plages(i), .Fin = p_Plages(i + 1), .Travailler = True})
            Next
            p_Ressource.Calendrier(l_Jour) = l_Liste
        Next
    End Sub

    Function Tache(p_Id As Long, p_Ressource As claAppRessource, p_Debut As Date, p_DebutPassage As Date, p_Fin As Date, p_Duree As Integer, p_Quantite As Double) As Tache
        ' Each task is planned and not finished, so selection keeps it when its dates fall in the
        ' window. Its ERP id, article code, label and zones reappear as columns of the exported
        ' rows.
        Dim oTache As New Tache With {.Identifiant = p_Id, .Identifiant_ERP = "OF" & p_Id, .Code_Ressource = p_Ressource.Code, .Ressource = p_Ressource,
            .Date_Debut_Tache = p_Debut, .Date_Debut_Passage = p_DebutPassage, .Date_Fin_Tache = p_Fin,
            .Duree_Passage_Prevue = p_Duree, .Quantite_Prevue = p_Quantite, .Tache_Planifiee = True}
        Dim oArticle As New EntiteTache With {.Code = "ART" & p_Id, .Libelle = "Article " & p_Id}
        oArticle.Zone_Configurable(1) = "Famille"
        oArticle.Zone_Configurable(2) = "Client"
        oTache.Entite(1) = oArticle
        Return oTache
    End Function

    ''' <summary>The plug-in activated on a new folder, as the host runs it.</summary>
    Function Plugin_Active(Optional p_Repertoire As String = Nothing) As claPlugin_Dranozo02
        Dim oPlugin As New claPlugin_Dranozo02
        ' Nothing gives a new folder. The assert ensures that a later failure comes from the
        ' export, not from activation.
        oPlugin.Initialiser(Configuration(If(p_Repertoire, Nouveau_Repertoire())))
        Assert.Equal("", oPlugin.Message)
        Return oPlugin
    End Function

    ''' <summary>Exports p_Taches and returns the sheet's rows below the headers, a line each.</summary>
    Function Exporter(oPlugin As claPlugin_Dranozo02, ParamArray p_Taches As Tache()) As List(Of String)
        oPlugin.Demarrer_Traitement(p_Taches.ToList())
        ' Reads the final file, so an export that writes no file gives an empty list.
        Return Lire_Lignes(Fichier_Final(oPlugin))
    End Function

    Function Fichier_Final(oPlugin As claPlugin_Dranozo02) As String
        Dim oConfig As New claXMLConfigPlugin_Dranozo02
        Dim oFlux As New CalreVo.Kernel.claXmlStream
        ' The path comes from the plug-in's own Configuration, after activation has appended .xlsx
        ' to the name.
        oFlux.Deserialiser(oPlugin.Configuration, oConfig)
        Return Path.Combine(oConfig.Repertoire_Sortie, oConfig.Nom_Fichier)
    End Function

    Function Lire_Lignes(p_Fichier As String) As List(Of String)
        Dim l_Lignes As New List(Of String)
        If Not File.Exists(p_Fichier) Then Return l_Lignes
        Using oClasseur As New XLWorkbook(p_Fichier)
            ' Skip(1) drops the header row, and RowsUsed leaves out empty rows.
            For Each oLigne As IXLRow In oClasseur.Worksheet("Export").RowsUsed().Skip(1)
                ' Always takes the first 12 columns, joined with ';' as in the tests' expected
                ' lines.
                l_Lignes.Add(String.Join(";", Enumerable.Range(1, 12).Select(Function(i) Texte(oLigne.Cell(i).Value))))
            Next
        End Using
        Return l_Lignes
    End Function

    Function Texte(p_Valeur As XLCellValue) As String
        ' Dates keep only the day, so the time of day stored in a cell is not compared.
        Return If(p_Valeur.IsDateTime, Jour(p_Valeur.GetDateTime()), p_Valeur.ToString())
    End Function

    Function Jour(p_Date As Date) As String
        Return p_Date.ToString("yyyy-MM-dd")
    End Function

End Module
