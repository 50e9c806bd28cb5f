Imports Interfaces
Imports DirectPlanning
Imports DpAppData
Imports CalreVo.Kernel
Imports System.Xml.Serialization
Imports ClosedXML.Excel
Imports System.IO
Imports Interfaces.Tache
Imports System.Windows.Forms

Public Class claPlugin_Dranozo02
Implements IDirectPlanningPlugin
Implements IDirectPlanningPlugin_V2

    'Version du plugin
    Private Const VERSION_PLUGIN As String = "1.0.2"
    'Format des dates pour la ligne
    Private Const FORMAT_DATE_LIGNE = "ddMMyy"
    'Date limite minimum pour le traitement de l'export.
    Private _Date_limite As Date
    'Date limite maximum pour le traitement de l'export
    Private _Date_limite_max As Date
    'Message
    Private _Message As String = String.Empty
    ' Statut du Plugin
    Private _Statut As eStatutActivationPlugin = eStatutActivationPlugin.eStatutActivationPlugin_Inactif
    'Le fichier de configuration
    Private _oXMLConfig As New claXMLConfigPlugin_Dranozo02
    Private _sw As claCsvStreamWriter
    Private _FilePathTemp As String = String.Empty
    Private _FilePathFinal As String = String.Empty
    Private _FileNameFinal As String = String.Empty
    Private _blnArret_Demande As Boolean = False
    Private _blnFichier_Ouvert As Boolean = False
    Private _intDebutFactionMatin As Integer = 0
    Private _intFinFactionMatin As Integer = 0
    Private _intDebutFactionApresMidi As Integer = 0
    Private _intFinFactionApresMidi As Integer = 0
    Private _intDebutFactionNuit As Integer = 0
    Private _intFinFactionNuit As Integer = 0
    Private _workBook As IXLWorkbook
    Private _workSheet As IXLWorksheet
    Private _intLigneCourante As Integer = 0

    Event PresenceElements(ByVal sender As Object, ByVal e As System.EventArgs) Implements Interfaces.IDirectPlanningPlugin.PresenceElements

    'Date de sélection minimum
    ReadOnly Property DateLimiteMin As Date Implements IDirectPlanningPlugin_V2.DateLimiteMin
        Get
            ' This is set only when processing starts. Before the first run it holds the default
            ' Date value.
            Return _Date_limite
        End Get
    End Property

    'Date de séléction maximum
    ReadOnly Property DateLimiteMax As Date Implements IDirectPlanningPlugin_V2.DateLimiteMax
        Get
            Return _Date_limite_max
        End Get
    End Property

    Private w_tabRessource As Dictionary(Of String, Dictionary(Of Date, Double)) = New Dictionary(Of String, Dictionary(Of Date, Double))

    ''' <summary>
    ''' Retour de la configuration
    ''' </summary>
    ReadOnly Property Configuration() As String Implements Interfaces.IDirectPlanningPlugin.Configuration
        Get
            Return f_Serialise(_oXMLConfig)
        End Get
    End Property

    ''' <summary>
    ''' Retourne l'identifiant du Plugin
    ''' </summary>
    ReadOnly Property GUID() As String Implements Interfaces.IDirectPlanningPlugin.GUID
        Get
            Return "1E04CAB7-DE6F-4970-AA53-E08333A92340"
        End Get
    End Property

    ''' <summary>
    ''' Retourne le type du Plugin
    ''' </summary>
    ReadOnly Property TypePlugin() As eTypePlugin Implements Interfaces.IDirectPlanningPlugin.TypePlugin
        Get
            Return eTypePlugin.eTypePlugin_Export_Unique
        End Get
    End Property

    ''' <summary>
    ''' Retourne le déclencheur du Plugin
    ''' </summary>
    ReadOnly Property Declencheur() As eTypeDeclencheurPlugin Implements Interfaces.IDirectPlanningPlugin.Declencheur
        Get
            Return eTypeDeclencheurPlugin.eTypeDeclencheurPlugin_Manuel
        End Get
    End Property

    ''' <summary>
    ''' Retourne le libellé
    ''' </summary>
    ReadOnly Property Libelle() As String Implements Interfaces.IDirectPlanningPlugin.Libelle
        Get
            Return "Quantités produites"
        End Get
    End Property

    ''' <summary>
    ''' Retourne la description
    ''' </summary>
    ReadOnly Property Description() As String Implements Interfaces.IDirectPlanningPlugin.Description
        Get
            Return "Retourne les quantités à produire par machine et par jour dans un fichier"
        End Get
    End Property

    ''' <summary>
    ''' Retourne la version du Plugin
    ''' </summary>
    ReadOnly Property Version() As String Implements Interfaces.IDirectPlanningPlugin.Version
        Get
            Return VERSION_PLUGIN
        End Get
    End Property

    ''' <summary>
    ''' Retourne le message du Plugin
    ''' </summary>
    ReadOnly Property Message() As String Implements Interfaces.IDirectPlanningPlugin.Message
        Get
            Return _Message
        End Get
    End Property

    ''' <summary>
    ''' Retourne le délai maximum d'exécution du Plugin
    ''' </summary>
    ReadOnly Property Delai_Execution_Maximum() As Integer Implements Interfaces.IDirectPlanningPlugin.Delai_Execution_Maximum
        Get
            Return 3600
        End Get
    End Property

    ''' <summary>
    ''' Initialiser .
    ''' </summary>
    ''' <param name="p_config"></param>
    ''' <remarks></remarks>
    Public Sub Initialiser(ByVal p_config As String) Implements Interfaces.IDirectPlanningPlugin.Initialiser
        '
        _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Inactif
        ' The status is reset to inactive first, so any failure in loading or checking leaves the
        ' plugin inactive.
        _Message = String.Empty

        'Chargement de la configuration
        If f_Charger_Configuration(p_config) Then
            If f_Controler_Configuration() Then
                'Configuration valide, le Plugin est activé
                _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Actif
            End If
        End If
    End Sub

    ''' <summary>
    ''' Démarrer du traitement du Plugin.
    ''' </summary>
    ''' <param name="ListeTaches"></param>
    ''' <remarks></remarks>
    ''' 
    Public Sub Demarrer_Traitement(ListeTaches As List(Of Interfaces.Tache)) Implements Interfaces.IDirectPlanningPlugin.Demarrer_Traitement
        '
        _Message = String.Empty
        _blnArret_Demande = False

        Try
            'Traitement
            f_Traitement(ListeTaches)
        Catch ex As Exception
            'Erreur 
            _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Erreur
            ' Any exception from processing ends in error status, with the exception text as the
            ' message.
            _Message = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Arrêter le traitement du Plugin.
    ''' </summary>
    ''' <param name="Immediat"></param>
    ''' <remarks></remarks>
    Public Sub Arreter_Traitement(ByVal Immediat As Boolean) Implements Interfaces.IDirectPlanningPlugin.Arreter_Traitement
        ' Both values of Immediat have the same effect: processing stops before the next task.
        Me._blnArret_Demande = True
    End Sub

    ''' <summary>
    ''' Créer le formulaire de configuration du Plugin.
    ''' </summary>
    ''' <param name="Formulaire_Parent"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Creer_Formulaire_ConfigForm(ByRef Formulaire_Parent As System.Windows.Forms.Form) As IDirectPlanningPluginForm Implements Interfaces.IDirectPlanningPlugin.Creer_Formulaire_ConfigForm
        Return New frmConfigPlugin_Dranozo02()
    End Function

    ''' <summary>
    ''' Traitement de l'export.
    ''' </summary>
    ''' <param name="ListeTaches"></param>
    ''' <remarks></remarks>
    Private Sub f_Traitement(ByVal ListeTaches As List(Of Interfaces.Tache))
        Dim oTache As Tache = Nothing
        _blnFichier_Ouvert = False

        _FileNameFinal = _oXMLConfig.Nom_Fichier
        _FilePathFinal = Path.Combine(_oXMLConfig.Repertoire_Sortie, _FileNameFinal)
        ' The temporary file sits in the output folder itself, so the final rename stays within
        ' one directory.
        _FilePathTemp = Path.Combine(_oXMLConfig.Repertoire_Sortie, "Temp-" & _FileNameFinal)
        ' The export window runs from the value GetFirstDayOfWeek returns for today up to today
        ' plus NbSemainesExport weeks. Example: 4 weeks gives today + 28 days.
        _Date_limite = DateTimeTools.GetFirstDayOfWeek(Today)
        _Date_limite_max = Today.AddDays(_oXMLConfig.NbSemainesExport * 7)
        _intDebutFactionMatin = _oXMLConfig.DebutFactionMatin
        _intDebutFactionApresMidi = _oXMLConfig.DebutFactionApresMidi
        _intDebutFactionNuit = _oXMLConfig.DebutFactionNuit

        If Not f_Creer_Workbook() Then
            _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Erreur
            _Message = "Erreur de création du classeur"
        End If
        ' Row 1 holds the headers, and tasks start on row 2.
        _intLigneCourante = 1

        'Ajout des entetes dans la feuille "export"
        f_Add_Entetes()

        Try
            'Tri de la liste par code
            ListeTaches.Sort(New TacheComparer)

            'Boucle sur les taches
            For Each oTache In ListeTaches.FindAll(AddressOf f_Filtrer_Tache)
                ' The stop request is checked only between tasks, so the task in progress is
                ' always written completely.
                If _blnArret_Demande Then
                    'Arrêt du traitement demandé
                    Exit For
                End If

                'Ajout de la tache dans la feuille
                If Not f_Traiter_Tache(oTache) Then
                    _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Erreur
                    Exit Sub
                End If
                ' Set once at least one task has been written. It decides whether a final file is
                ' produced.
                _blnFichier_Ouvert = True

            Next
        Catch ex As Exception
            'Erreur
            _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Erreur
            _Message = "[Traitement - Tache #" & If(oTache Is Nothing, "", CStr(oTache.Identifiant)) & "] " & ex.Message
            If _sw IsNot Nothing Then _sw.Close()
            Exit Sub
        End Try

        ' suppression du fichier temporaire et création du fichier final
        If Not f_Sauvegarde_Fichier() Then
            Exit Sub
        End If
        ' Without any written task, no final file is created. After a stop, the temporary file is
        ' deleted instead of renamed.
        If _blnFichier_Ouvert Then
            If _blnArret_Demande Then
                File.Delete(_FilePathTemp)
                _Message = "Le traitement a été interrompu. Le fichier d'export n'a pas été créé."
            Else
                If Not f_Creer_Fichier_Final() Then
                    Exit Sub
                End If
            End If
        Else
            _Message = "Aucune tâche ne correspond aux critères de sélection. Le fichier d'export n'a pas été créé."
        End If
        '
        'Succès
        _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Actif
    End Sub

    ''' <summary>
    ''' Filtre la tache.
    ''' </summary>
    ''' <param name="p_tache"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Filtrer_Tache(ByVal p_tache As Interfaces.Tache) As Boolean

        ' Ressource que si tache planifiée 
        If Not p_tache.Tache_Planifiee Then
            Return False
        End If

        ' Ressource que si tache pas terminée 
        If p_tache.Tache_Terminee Then
            Return False
        End If

        ' Filtre seulement les taches qui ont lieu cette semaine ou plus tard
        '   DDU < Date limite max 
        '   DFU > Date limite min
        If Not (p_tache.Date_Debut_Tache < _Date_limite_max AndAlso p_tache.Date_Fin_Tache > _Date_limite) Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Traite la tache.
    ''' </summary>
    ''' <param name="p_tache"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Traiter_Tache(p_tache As Interfaces.Tache) As Boolean
        Try
            Dim dteDate As DateTime = p_tache.Date_Debut_Tache.Date
            Dim dblQuantite As Double = 0
            ' Key is (date, shift name) and value is (quantity, run minutes, setup minutes). A
            ' night shift is always keyed by the date on which it starts, even for minutes worked
            ' after midnight.
            Dim l_tabPassageReglage As New Dictionary(Of Tuple(Of DateTime, String), Tuple(Of Double, Integer, Integer))
            Dim l_intDebutFaction As Integer = 0
            Dim l_intFinFaction As Integer = 0
            Dim l_strFaction As String = ""

            'Traitement des dates a cheval sur la faction de nuit
            While dteDate.Date <= p_tache.Date_Fin_Tache.Date
                ' A task ending before the morning shift on its last day has only night time that
                ' day. That time belongs to the previous day's night, which is already registered,
                ' so the walk stops here.
                If (p_tache.Date_Fin_Tache.Date = dteDate.Date) AndAlso
                    (p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes < _intDebutFactionMatin) Then
                    Exit While
                End If
                'boucle sur les factions
                For i As Integer = 1 To 3
                    Select Case i
                        Case 1
                            l_intDebutFaction = _intDebutFactionNuit
                            l_intFinFaction = _intDebutFactionMatin
                            l_strFaction = "Nuit"
                        Case 2
                            l_intDebutFaction = _intDebutFactionMatin
                            l_intFinFaction = _intDebutFactionApresMidi
                            l_strFaction = "Matin"
                        Case 3
                            l_intDebutFaction = _intDebutFactionApresMidi
                            l_intFinFaction = _intDebutFactionNuit
                            l_strFaction = "Après-Midi"
                    End Select

                    ' There are four cases, depending on whether dteDate is the task's start day,
                    ' end day, both, or a day strictly in between.
                    If (p_tache.Date_Debut_Tache.Date < dteDate.Date) AndAlso (p_tache.Date_Fin_Tache.Date > dteDate.Date) Then
                        If l_intDebutFaction > l_intFinFaction Then
                            If Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, "Nuit")) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.AddDays(-1).Date, "Nuit"), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                        Else
                            If Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.Date, l_strFaction)) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.Date, l_strFaction), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                        End If
                    ElseIf (p_tache.Date_Debut_Tache.Date < dteDate.Date) AndAlso (p_tache.Date_Fin_Tache.Date = dteDate.Date) Then
                        If l_intDebutFaction > l_intFinFaction Then
                            If Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, l_strFaction)) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.AddDays(-1).Date, "Nuit"), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                        Else
                            ' On the end day, a day shift is registered only if the task ends
                            ' after that shift starts.
                            If (p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes > l_intDebutFaction) AndAlso Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.Date, l_strFaction)) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.Date, l_strFaction), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                        End If
                    ElseIf (p_tache.Date_Debut_Tache.Date = dteDate.Date) AndAlso (p_tache.Date_Fin_Tache.Date > dteDate.Date) Then
                        If l_intDebutFaction > l_intFinFaction Then
                            ' On the start day, the previous day's night is registered only if the
                            ' task starts before the morning shift begins.
                            If (p_tache.Date_Debut_Tache.TimeOfDay.TotalMinutes < _intDebutFactionMatin) AndAlso Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, l_strFaction)) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.AddDays(-1).Date, "Nuit"), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                        Else
                            ' On the start day, a day shift is registered only if the task starts
                            ' before that shift ends.
                            If (p_tache.Date_Debut_Tache.TimeOfDay.TotalMinutes < l_intFinFaction) AndAlso Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.Date, l_strFaction)) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.Date, l_strFaction), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                        End If
                    ElseIf (p_tache.Date_Debut_Tache.Date = dteDate.Date) AndAlso (p_tache.Date_Fin_Tache.Date = dteDate.Date) Then
                        If l_intDebutFaction > l_intFinFaction Then
                            If (p_tache.Date_Debut_Tache.TimeOfDay.TotalMinutes < l_intFinFaction) AndAlso Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, l_strFaction)) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.AddDays(-1).Date, "Nuit"), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                            If (p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes < l_intFinFaction) AndAlso Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, l_strFaction)) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.AddDays(-1).Date, "Nuit"), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                        Else
                            If p_tache.Date_Debut_Tache.TimeOfDay.TotalMinutes < l_intFinFaction Then
                                If (p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes > l_intDebutFaction) AndAlso Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.Date, l_strFaction)) Then
                                    l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.Date, l_strFaction), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                                End If
                            End If
                        End If
                    End If

                Next

                dteDate = dteDate.AddDays(1)
            End While

            dteDate = p_tache.Date_Debut_Tache.Date
            ' Second pass: it runs from the start date to the end date plus one day. The extra day
            ' is needed because a night starting on the end date is computed from the following
            ' date.
            Do
                Dim l_intDureePassageJour As Integer = 0
                Dim l_intDureePassageJourPrec As Integer = 0
                Dim l_intDureeReglageJour As Integer = 0
                Dim l_intDureeReglageJourPrec As Integer = 0
                'boucle sur les factions
                For i As Integer = 1 To 3
                    Select Case i
                        Case 1
                            l_intDebutFaction = _intDebutFactionNuit
                            l_intFinFaction = _intDebutFactionMatin
                            l_strFaction = "Nuit"
                        Case 2
                            l_intDebutFaction = _intDebutFactionMatin
                            l_intFinFaction = _intDebutFactionApresMidi
                            l_strFaction = "Matin"
                        Case 3
                            l_intDebutFaction = _intDebutFactionApresMidi
                            l_intFinFaction = _intDebutFactionNuit
                            l_strFaction = "Après-Midi"
                    End Select
                    ' A night shift is the one whose start is later than its end, because it wraps
                    ' past midnight. Its minutes are the evening of the previous day (night start
                    ' to 1440) plus the early hours of dteDate (0 to the morning start). They are
                    ' booked under the previous day's date. Example: night 1320, morning 360 gives
                    ' 120 + 360 = up to 480 minutes.
                    If l_intDebutFaction > l_intFinFaction Then
                        ' 1440 is the number of minutes in a day, so this covers the evening part
                        ' of the previous day.
                        l_intDureePassageJourPrec = f_Duree_Passage_Date(p_tache, dteDate.AddDays(-1), l_intDebutFaction, 1440, False)
                        l_intDureeReglageJourPrec = f_Duree_Reglage_Date(p_tache, dteDate.AddDays(-1), l_intDebutFaction, 1440, False)
                        l_intDureePassageJourPrec = l_intDureePassageJourPrec + f_Duree_Passage_Date(p_tache, dteDate, 0, l_intFinFaction, False)
                        l_intDureeReglageJourPrec = l_intDureeReglageJourPrec + f_Duree_Reglage_Date(p_tache, dteDate, 0, l_intFinFaction, False)

                        If l_intDureePassageJourPrec > 0 OrElse l_intDureeReglageJourPrec > 0 Then
                            If Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, "Nuit")) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.AddDays(-1).Date, "Nuit"), New Tuple(Of Double, Integer, Integer)(0, 0, 0))
                            End If
                            ' Quantity is prorated on run time only; setup minutes carry no
                            ' quantity. Example: 1000 planned over 500 run minutes, with 120 run
                            ' minutes in the shift, gives 1000 / 500 * 120 = 240.
                            dblQuantite = p_tache.Quantite_Prevue / p_tache.Duree_Passage_Prevue * l_intDureePassageJourPrec
                            If l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, "Nuit")) Then
                                Dim l_totaux As Tuple(Of Double, Integer, Integer) = l_tabPassageReglage(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, "Nuit"))
                                ' Tuples are immutable, so the entry is replaced by a new tuple
                                ' holding the summed values.
                                l_totaux = New Tuple(Of Double, Integer, Integer)(l_totaux.Item1 + dblQuantite, l_totaux.Item2 + l_intDureePassageJourPrec, l_totaux.Item3 + l_intDureeReglageJourPrec)
                                l_tabPassageReglage(New Tuple(Of Date, String)(dteDate.AddDays(-1).Date, "Nuit")) = l_totaux
                            Else
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.AddDays(-1).Date, "Nuit"), New Tuple(Of Double, Integer, Integer)(dblQuantite, l_intDureePassageJourPrec, l_intDureeReglageJourPrec))
                            End If
                        End If
                    Else
                        l_intDureePassageJour = f_Duree_Passage_Date(p_tache, dteDate, l_intDebutFaction, l_intFinFaction, False)
                        l_intDureeReglageJour = f_Duree_Reglage_Date(p_tache, dteDate, l_intDebutFaction, l_intFinFaction, False)
                        ' A shift is added or summed only when it has run or setup minutes, so the
                        ' zero entries from the first pass stay at zero.
                        If l_intDureePassageJour > 0 OrElse l_intDureeReglageJour > 0 Then
                            dblQuantite = p_tache.Quantite_Prevue / p_tache.Duree_Passage_Prevue * l_intDureePassageJour
                            'Ajout de la tache dans le tableau si elle n'existe pas
                            If Not l_tabPassageReglage.ContainsKey(New Tuple(Of Date, String)(dteDate.Date, l_strFaction)) Then
                                l_tabPassageReglage.Add(New Tuple(Of DateTime, String)(dteDate.Date, l_strFaction), New Tuple(Of Double, Integer, Integer)(dblQuantite, l_intDureePassageJour, l_intDureeReglageJour))
                            Else
                                Dim l_totaux As Tuple(Of Double, Integer, Integer) = l_tabPassageReglage(New Tuple(Of Date, String)(dteDate.Date, l_strFaction))
                                l_totaux = New Tuple(Of Double, Integer, Integer)(l_totaux.Item1 + dblQuantite, l_totaux.Item2 + l_intDureePassageJour, l_totaux.Item3 + l_intDureeReglageJour)
                                l_tabPassageReglage(New Tuple(Of Date, String)(dteDate.Date, l_strFaction)) = l_totaux
                            End If
                        End If
                    End If
                Next

                'incrementation de la date
                dteDate = dteDate.AddDays(1)
            Loop While dteDate <= p_tache.Date_Fin_Tache.Date.AddDays(1)

            ' One row is written per registered (date, shift), in the dictionary's key enumeration
            ' order.
            For Each l_datefaction In l_tabPassageReglage.Keys
                Dim l_totaux As Tuple(Of Double, Integer, Integer) = l_tabPassageReglage(l_datefaction)
                f_Add_Tache(p_tache, l_datefaction, l_totaux.Item1, l_totaux.Item2, l_totaux.Item3)
            Next
        Catch ex As Exception
            _Message = ex.Message
            Return False
        End Try


        Return True
    End Function

    ''' <summary>
    ''' Calcul la durée entre 2 heures.
    ''' </summary>
    ''' <param name="p_tache"></param>
    ''' <param name="p_blnDebut"></param>
    ''' <param name="p_blnFin"></param>
    ''' <param name="p_intDebut"></param>
    ''' <param name="p_intFin"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Calcul_Duree(ByRef p_tache As Interfaces.Tache, p_blnDebut As Boolean, p_blnFin As Boolean, p_intDebut As Integer, p_intFin As Integer) As Integer
        'Date de début de la tâche avant le début du jour et date de fin de la tache après le début du jour

        Dim l_DureeHeure As Integer = 0
        'Si les dates sont dans la date du jour
        If p_blnDebut AndAlso p_blnFin Then
            'Date de début de la tâche après le début de l'interval et avant sa fin et la date de fin de la tâche après la fin de l'interval
            If p_intDebut <= p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes AndAlso _
                p_intFin > p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes AndAlso p_intFin <= p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes Then
                l_DureeHeure = p_intFin - p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes
            ElseIf p_intDebut <= p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes AndAlso p_intFin >= p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes Then
                'Date de début de la tâche avant le début de l'interval et date de fin de la tâche après la fin de l'interval
                l_DureeHeure = p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes - p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes
            ElseIf p_intDebut > p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes AndAlso p_intDebut < p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes AndAlso p_intFin < p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes Then
                'Date de début de la tâche après le début du jour et avant la fin du jour et date de fin de la tache après le début du jour
                l_DureeHeure = p_intFin - p_intDebut
            ElseIf p_intDebut > p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes AndAlso p_intDebut < p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes AndAlso p_intFin >= p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes Then
                l_DureeHeure = p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes - p_intDebut
            End If
        ElseIf (p_blnDebut AndAlso Not p_blnFin) Then
            If p_intFin > p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes Then
                If p_intDebut <= p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes Then
                    l_DureeHeure = p_intFin - p_tache.Date_Debut_Passage.TimeOfDay.TotalMinutes
                Else
                    l_DureeHeure = p_intFin - p_intDebut
                End If
            End If
        ElseIf (p_blnFin) Then
            If p_intDebut < p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes Then
                If p_intFin > p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes Then
                    l_DureeHeure = p_tache.Date_Fin_Tache.TimeOfDay.TotalMinutes - p_intDebut
                Else
                    l_DureeHeure = p_intFin - p_intDebut
                End If
            End If
        Else
            'Date de début et de la tache en dehors du jour
            l_DureeHeure = p_intFin - p_intDebut
        End If

        'Retourne la duree
        Return l_DureeHeure
    End Function

    ''' <summary>
    ''' Retourne la duree de reglage pour une journée en minutes (en prenant compte du calendrier)
    ''' </summary>
    ''' <param name="p_tache">Tache concernée</param>
    ''' <param name="p_Date"></param>
    ''' <param name="p_HeureDebutFaction"></param>
    ''' <param name="p_HeureFinFaction"></param>
    ''' <param name="p_blnDureePrec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Duree_Reglage_Date(ByRef p_tache As Interfaces.Tache, p_Date As DateTime, p_HeureDebutFaction As Integer, p_HeureFinFaction As Integer, p_blnDureePrec As Boolean) As Integer
        ' Setup time is the span from the task start to the run start (Date_Debut_Tache to
        ' Date_Debut_Passage).
        Dim l_dureeReglageDate As Integer = 0

        Dim l_dureeReglageDatePrec As Integer
        l_dureeReglageDate = f_Duree_Journee(p_tache, p_tache.Date_Debut_Tache, p_tache.Date_Debut_Passage, p_HeureDebutFaction, p_HeureFinFaction, p_Date, l_dureeReglageDatePrec)
        'Si on recupère la durée de la date precedante
        If p_blnDureePrec Then
            f_Duree_Reglage_Date = l_dureeReglageDatePrec
        Else
            f_Duree_Reglage_Date = l_dureeReglageDate
        End If
    End Function

    ''' <summary>
    ''' Retourne la duree de la journée d'une tache en minutes (en prenant compte du calendrier)
    ''' </summary>
    ''' <param name="p_tache">Tache concernée</param>
    ''' <param name="p_Date"></param>
    ''' <param name="p_HeureDebutFaction"></param>
    ''' <param name="p_HeureFinFaction"></param>
    ''' <param name="p_blnTempsJourPrec">
    ''' Si True, retourne la duree de la journée precedante de la date
    ''' Si False, retournera la durée entre le debut de la tache et la date
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Duree_Passage_Date(ByRef p_tache As Interfaces.Tache, p_Date As DateTime, p_HeureDebutFaction As Integer, p_HeureFinFaction As Integer, p_blnTempsJourPrec As Boolean) As Integer
        ' Run time is the span from the run start to the task end (Date_Debut_Passage to
        ' Date_Fin_Tache).
        Dim l_dureePassageJour As Integer = 0

        Dim l_dureePassageJourPrec As Integer = 0

        l_dureePassageJour = f_Duree_Journee(p_tache, p_tache.Date_Debut_Passage, p_tache.Date_Fin_Tache, p_HeureDebutFaction, p_HeureFinFaction, p_Date, l_dureePassageJourPrec)
        'Si on recupère la durée de la date precedante
        If p_blnTempsJourPrec Then
            f_Duree_Passage_Date = l_dureePassageJourPrec
        Else
            f_Duree_Passage_Date = l_dureePassageJour
        End If
    End Function

    ''' <summary>
    ''' The interval is clipped to the day p_Date. It starts at its own time if it begins that day,
    ''' otherwise at 0. It ends at its own time if it ends that day, otherwise at 1440. A day
    ''' outside the interval gives 0. p_Date must have no time part, or none of the date comparisons
    ''' can match.
    ''' </summary>
    Private Function f_Duree_Journee(ByRef p_tache As Interfaces.Tache, p_dteDebut As DateTime, p_dteFin As DateTime, p_HeureDebutFaction As Integer, p_HeureFinFaction As Integer, p_Date As DateTime, ByRef p_dblDureeTotalJourPrec As Integer) As Integer

        Dim l_duree As Integer = 0
        Dim l_dureePrec As Integer = 0
        Dim l_PlageHoraireJour As List(Of claAppIntervalCalendrier) = p_tache.Ressource.getPlageHoraireJour(p_Date)
        'si la date de debut est sur le jour meme et la date de fin aussi
        If (p_dteDebut.Date = p_Date) AndAlso (p_dteFin.Date = p_Date) Then
            ' CInt rounds the minute counts, so seconds are rounded to the nearest minute.
            l_duree = f_getDureeJournee(CInt(p_dteDebut.TimeOfDay.TotalMinutes), CInt(p_dteFin.TimeOfDay.TotalMinutes), p_HeureDebutFaction, p_HeureFinFaction, l_PlageHoraireJour, l_dureePrec)
            'si la date fin est sup a la date debut
        ElseIf (p_dteDebut.Date = p_Date) AndAlso (p_dteFin.Date > p_Date) Then
            l_duree = f_getDureeJournee(CInt(p_dteDebut.TimeOfDay.TotalMinutes), 1440, p_HeureDebutFaction, p_HeureFinFaction, l_PlageHoraireJour, l_dureePrec)
        ElseIf (p_dteDebut.Date < p_Date) AndAlso (p_dteFin.Date > p_Date) Then
            l_duree = f_getDureeJournee(0, 1440, p_HeureDebutFaction, p_HeureFinFaction, l_PlageHoraireJour, l_dureePrec)
        ElseIf (p_dteDebut.Date < p_Date) AndAlso (p_dteFin.Date = p_Date) Then
            l_duree = f_getDureeJournee(0, CInt(p_dteFin.TimeOfDay.TotalMinutes), p_HeureDebutFaction, p_HeureFinFaction, l_PlageHoraireJour, l_dureePrec)
        End If
        p_dblDureeTotalJourPrec = l_dureePrec
        Return l_duree
    End Function
    ''' <summary>
    ''' Retourne la duree de la journée suivant le calendrier
    ''' </summary>
    ''' <param name="p_intDebut"></param>
    ''' <param name="p_intFin"></param>
    ''' <param name="p_HeureDebutFaction"></param>
    ''' <param name="p_HeureFinFaction"></param>
    ''' <param name="p_List"></param>
    ''' <param name="p_dblDureeTotalJourPrec"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ''' 
    Private Function f_getDureeJournee(ByVal p_intDebut As Integer, ByVal p_intFin As Integer, p_HeureDebutFaction As Integer, p_HeureFinFaction As Integer, ByRef p_List As List(Of DirectPlanning.claAppIntervalCalendrier), ByRef p_dblDureeTotalJourPrec As Integer) As Integer
        ' All values are minutes from midnight. The result is the sum, over the working calendar
        ' intervals, of the overlap between the task portion, the shift window and the interval.
        ' Example: task 480 to 720, morning 360 to 840, calendar 420 to 720 gives 720 - 480 = 240.
        Dim l_res As Integer = 0
        For Each oCal As DirectPlanning.claAppIntervalCalendrier In p_List
            Dim l_Duree As Integer = 0
            If p_intDebut <= oCal.Fin AndAlso p_intFin >= oCal.Debut Then
                ' For a wrapping shift window, a calendar interval that lies entirely in the
                ' daytime gap between the shift's end and its start is skipped.
                If p_HeureDebutFaction > p_HeureFinFaction AndAlso oCal.Debut >= p_HeureFinFaction AndAlso oCal.Fin <= p_HeureDebutFaction Then
                    Continue For
                End If
                ' The task portion lies wholly outside the shift window.
                If p_intDebut >= p_HeureFinFaction OrElse p_intFin <= p_HeureDebutFaction Then
                    Continue For
                End If
                ' The calendar interval lies wholly outside the shift window.
                If oCal.Debut >= p_HeureFinFaction OrElse oCal.Fin <= p_HeureDebutFaction Then
                    Continue For
                End If
                'Verifie si le calendrier est travail est true
                If oCal.Travailler Then
                    Dim l_intDebut As Integer = Math.Max(p_HeureDebutFaction, oCal.Debut)
                    Dim l_intFin As Integer = Math.Min(p_HeureFinFaction, oCal.Fin)
                    If l_intDebut <= p_intDebut AndAlso l_intFin >= p_intFin Then
                        l_Duree = p_intFin - p_intDebut
                    ElseIf l_intDebut <= p_intDebut AndAlso l_intFin > p_intDebut AndAlso l_intFin <= p_intFin Then
                        l_Duree = l_intFin - p_intDebut
                    ElseIf l_intDebut > p_intDebut AndAlso l_intDebut < p_intFin AndAlso l_intFin < p_intFin Then
                        l_Duree = l_intFin - l_intDebut
                    ElseIf l_intDebut > p_intDebut AndAlso p_intFin > l_intDebut AndAlso l_intFin >= p_intFin Then
                        l_Duree = p_intFin - l_intDebut
                    Else
                        l_Duree = 0
                    End If
                End If
                l_res = l_res + l_Duree
            End If
        Next

        Return l_res
    End Function

    ''' <summary>
    ''' Créer un workbook et la feuille d'export
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Creer_Workbook() As Boolean
        'Création du classeur & feuille d'export
        _workBook = New XLWorkbook()
        _workSheet = Ajouter_Feuille("Export")

        If _workSheet Is Nothing Then
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Enregistre les modifications apportées au fichier
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Sauvegarde_Fichier() As Boolean
        Try
            'Sauvegarde dans un fichier temporaire
            _workBook.SaveAs(_FilePathTemp)
        Catch ex As Exception
            _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Erreur
            _Message = "[Traitement - SaveAs] " & ex.Message
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' Ajouter une nouvelle feuille dans le classeur
    ''' </summary>
    ''' <param name="p_strNom">Nom de la feuille à créer</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Ajouter_Feuille(p_strNom As String) As IXLWorksheet
        Dim worksheet As IXLWorksheet = Nothing
        'Test existence
        If _workBook.Worksheets.TryGetWorksheet(p_strNom, worksheet) Then
            'La feuille existe deja
            Ajouter_Feuille = Nothing
        Else
            'Ajout de la feuille
            Ajouter_Feuille = _workBook.Worksheets.Add(p_strNom)
        End If
    End Function

    ''' <summary>
    ''' Copie du fichier temporaire dans le repertoire de sortie
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Copier_Fichier_Dest() As Boolean

    End Function

    ''' <summary>
    ''' Ajout des entetes pour l'export.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Add_Entetes()

        ' Header order must match the column order written by f_Add_Tache.
        _workSheet.Row(_intLigneCourante).Cell(1).Value = "Code Machine"
        _workSheet.Row(_intLigneCourante).Cell(2).Value = "Date"
        _workSheet.Row(_intLigneCourante).Cell(3).Value = "Faction"
        _workSheet.Row(_intLigneCourante).Cell(4).Value = "ID tâche"
        _workSheet.Row(_intLigneCourante).Cell(5).Value = "ID ERP"
        _workSheet.Row(_intLigneCourante).Cell(6).Value = "Temps de réglage sur la faction"
        _workSheet.Row(_intLigneCourante).Cell(7).Value = "Temps de passage sur la faction"
        _workSheet.Row(_intLigneCourante).Cell(8).Value = "Quantité sur la faction"
        _workSheet.Row(_intLigneCourante).Cell(9).Value = "Famille Article"
        _workSheet.Row(_intLigneCourante).Cell(10).Value = "Code article"
        _workSheet.Row(_intLigneCourante).Cell(11).Value = "Désignation article"
        _workSheet.Row(_intLigneCourante).Cell(12).Value = "Client"
        _intLigneCourante += 1
    End Sub


    ''' <summary>
    ''' Ajoute la tache dans la feuille xlsx
    ''' </summary>
    ''' <param name="p_Tache">Tache à ajouter</param>
    ''' <remarks></remarks>
    Private Sub f_Add_Tache(ByRef p_Tache As Interfaces.Tache, p_Date As Tuple(Of DateTime, String), p_Quantite As Double, p_totalPassageJour As Double, p_totalReglagejour As Double)
        'traitement de la tache
        'Code Machine;Date;Faction;ID tâche;ID ERP;Temps de réglage sur la faction;Temps de passage sur la faction;Quantité sur la faction;Famille Article;Code article;Désignation article;Client
        _workSheet.Row(_intLigneCourante).Cell(1).Value = p_Tache.Ressource.Code
        ' For a night row this is the day on which the night starts, not the day it ends.
        _workSheet.Row(_intLigneCourante).Cell(2).Value = p_Date.Item1
        _workSheet.Row(_intLigneCourante).Cell(3).Value = p_Date.Item2
        _workSheet.Row(_intLigneCourante).Cell(4).Value = p_Tache.Identifiant
        _workSheet.Row(_intLigneCourante).Cell(5).Value = p_Tache.Identifiant_ERP
        ' The setup total goes in column 6 and run time in column 7, while the parameters arrive
        ' as run then setup.
        _workSheet.Row(_intLigneCourante).Cell(6).Value = p_totalReglagejour
        _workSheet.Row(_intLigneCourante).Cell(7).Value = p_totalPassageJour
        ' A NaN quantity, as from 0 / 0, is written as 0. Math.Round rounds halves to even, so 2.5
        ' is written as 2 and 3.5 as 4.
        _workSheet.Row(_intLigneCourante).Cell(8).Value = If(Double.IsNaN(p_Quantite), 0, Math.Round(p_Quantite))
        ' Columns 9 and 12 come from configurable zones 1 and 2 of Entite(1), matching the
        ' "Famille Article" and "Client" headers.
        _workSheet.Row(_intLigneCourante).Cell(9).Value = XLCellValue.FromObject(p_Tache.Entite(1).Zone_Configurable(1))
        _workSheet.Row(_intLigneCourante).Cell(10).Value = p_Tache.Entite(1).Code
        _workSheet.Row(_intLigneCourante).Cell(11).Value = p_Tache.Entite(1).Libelle
        _workSheet.Row(_intLigneCourante).Cell(12).Value = XLCellValue.FromObject(p_Tache.Entite(1).Zone_Configurable(2))

        _intLigneCourante += 1

    End Sub

    ''' <summary>
    ''' Ouvrir le fichier temporaire
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub f_Ouvrir_Nouveau_Fichier()
        _sw = New claCsvStreamWriter(_FilePathTemp, ";", New System.Text.UTF8Encoding(False), False)
        _sw.ReplaceSeparatorInValues = True
        _blnFichier_Ouvert = True
    End Sub

    ''' <summary>
    ''' Créer le fichier
    ''' </summary>
    ''' <remarks></remarks>
    Private Function f_Creer_Fichier_Final() As Boolean

        'Suppression du fichier final existant
        Dim i As Integer = 0
        ' Up to 10 delete attempts are made, with a one-second pause after each failure. This
        ' gives about ten seconds for a locked file, for example one open in Excel.
        While File.Exists(_FilePathFinal) And i < 10
            i = i + 1
            Try
                File.Delete(_FilePathFinal)
            Catch ex As Exception
                Threading.Thread.Sleep(1000)
            End Try
        End While

        If File.Exists(_FilePathFinal) Then
            _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Erreur
            _Message = "[Traitement - RenameFile] Le fichier est en cours d'utilisation"
            Return False
        Else

            Try
                ' RenameFile takes a bare file name, not a path, and it throws if that name
                ' already exists. The existing final file therefore has to be removed first.
                My.Computer.FileSystem.RenameFile(_FilePathTemp, _FileNameFinal)
                _Message = "Le fichier d'export a été créé."
            Catch ex As Exception
                _Statut = eStatutActivationPlugin.eStatutActivationPlugin_Erreur
                _Message = "[Traitement - RenameFile] " & ex.Message
                Return False
            End Try
            Return True
        End If

    End Function

    ''' <summary>
    ''' Charge la configuration
    ''' </summary>
    ''' <param name="p_Config"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Charger_Configuration(ByVal p_Config As String) As Boolean
        Dim xmlFichier As New claXmlStream
        _oXMLConfig = New claXMLConfigPlugin_Dranozo02

        'traitement des parametres par défaut
        If String.IsNullOrWhiteSpace(p_Config) Then
            ' An empty configuration keeps the default settings, which still have to pass the
            ' folder and file name checks.
            Return True
        End If

        Try
            xmlFichier.Deserialiser(p_Config, _oXMLConfig)
        Catch ex As Exception
            _Message = "Erreur chargement configuration : " & ex.Message
            Return False
        End Try

        Return True
    End Function

    ''' <summary>
    ''' Verif de la config
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Controler_Configuration() As Boolean
        _Message = ""
        'On verif que le fichier de sortie est accessible
        If Not Controler_Repertoire(_oXMLConfig.Repertoire_Sortie) Then
            Return False
        End If

        'On verif le nom de fichier
        If Not f_Controler_Fichier() Then
            Return False
        End If

        Return True
    End Function

    Public Function Controler_Repertoire(p_Repertoire_Sortie As String) As Boolean
        _Message = ""

        'On verif que le fichier de sortie est accessible
        If String.IsNullOrWhiteSpace(p_Repertoire_Sortie) Then
            _Message = "Le répertoire n'est pas renseigné.  Veuillez choisir un chemin valide."
            Return False
        End If

        If Not My.Computer.FileSystem.DirectoryExists(p_Repertoire_Sortie) Then
            _Message = "Ce répertoire n'existe pas.  Veuillez choisir un chemin valide."
            Return False
        End If

        Dim strTempFile As String = "temp.txt"
        ' Write access is checked through a probe file named temp.txt in the chosen folder.
        If Not FileTools.CanWrite(Path.Combine(p_Repertoire_Sortie, strTempFile)) Then
            _Message = "Les droits d'écriture ne sont pas suffisants dans ce répertoire.  Veuillez choisir un chemin valide."
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Verification du nom de fichier de sortie
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function f_Controler_Fichier() As Boolean
        If String.IsNullOrWhiteSpace(_oXMLConfig.Nom_Fichier) Then
            _Message = "Veuillez renseigner le nom du fichier"
            Return False
        End If
        'On vérif qu'il n'y a pas de char invalide
        For Each invalidChar As Char In Path.GetInvalidFileNameChars
            If _oXMLConfig.Nom_Fichier.Contains(invalidChar) Then
                _Message = "Le nom du fichier contient des caractères non autorisés"
                Return False
            End If
        Next
        'Rajout de l'extension si besoin
        If Not _oXMLConfig.Nom_Fichier.Contains(".") Then
            ' Any dot counts as an extension, so ".xlsx" is appended only to names without a dot.
            ' The change is kept in the configuration and appears in the serialized Configuration.
            _oXMLConfig.Nom_Fichier = _oXMLConfig.Nom_Fichier & ".xlsx"
        End If
        Return True
    End Function

    Private Function f_Serialise(p_config As claXMLConfigPlugin_Dranozo02) As String
        Dim oClaIOXML As New claXmlStream
        Dim strRet As String
        Try
            strRet = oClaIOXML.Serialiser(p_config)
        Catch ex As Exception
            'problème de sérialisation dû à une présence anormale de caractères invalides probablement
            'On recharge donc un objet de paramétrage par défaut qui ne lancera plus d'erreur
            Dim oDefaut As New claXMLConfigPlugin_Dranozo02
            ' If serialization fails, the XML of a default configuration is returned instead of
            ' the current settings.
            strRet = oClaIOXML.Serialiser(oDefaut)
        End Try
        Return strRet
    End Function

    Private Function f_Deserialise(p_config As String) As claXMLConfigPlugin_Dranozo02
        Dim oClaIOXML As New claXmlStream
        Dim oRet As New claXMLConfigPlugin_Dranozo02
        Try
            oClaIOXML.Deserialiser(Me.Configuration, oRet)
        Catch ex As Exception
            'problème de désérialisation dû à une présence anormale de caractères invalides probablement
            'On recharge donc un objet de paramétrage par défaut qui ne lancera plus d'erreur
            oRet = New claXMLConfigPlugin_Dranozo02
        End Try
        Return oRet
    End Function


    ''' <summary>
    ''' Controler la configuration.
    ''' </summary>
    ''' <param name="p_oXMLConfig"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function Controler_Configuration(p_oXMLConfig As claXMLConfigPlugin_Dranozo02) As Boolean Implements Interfaces.IDirectPlanningPlugin_V2.Controler_Configuration
        ' The passed object becomes the active configuration before it is checked, so it stays in
        ' place even when the check fails. _Statut is not changed here.
        Me._oXMLConfig = p_oXMLConfig
        Return f_Controler_Configuration()
    End Function
End Class
