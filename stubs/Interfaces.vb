' Stand-in for the host program's plug-in contract (namespace Interfaces): only the types and
' members that the plug-in implements or reads. The host fills the tasks it hands over.
Namespace Interfaces

    Public Enum eStatutActivationPlugin
        eStatutActivationPlugin_Inactif
        eStatutActivationPlugin_Actif
        eStatutActivationPlugin_Erreur
    End Enum

    Public Enum eTypePlugin
        eTypePlugin_Export_Unique
    End Enum

    Public Enum eTypeDeclencheurPlugin
        eTypeDeclencheurPlugin_Manuel
    End Enum

    Public Interface IDirectPlanningPlugin
        Event PresenceElements(ByVal sender As Object, ByVal e As EventArgs)
        ReadOnly Property Configuration() As String
        ReadOnly Property GUID() As String
        ReadOnly Property TypePlugin() As eTypePlugin
        ReadOnly Property Declencheur() As eTypeDeclencheurPlugin
        ReadOnly Property Libelle() As String
        ReadOnly Property Description() As String
        ReadOnly Property Version() As String
        ReadOnly Property Message() As String
        ReadOnly Property Delai_Execution_Maximum() As Integer
        Sub Initialiser(ByVal p_config As String)
        Sub Demarrer_Traitement(ListeTaches As List(Of Tache))
        Sub Arreter_Traitement(ByVal Immediat As Boolean)
        Function Creer_Formulaire_ConfigForm(ByRef Formulaire_Parent As Form) As IDirectPlanningPluginForm
    End Interface

    Public Interface IDirectPlanningPluginForm
        Property Configuration As String
        Sub Configurer(Config As String)
        Function Afficher() As DialogResult
        Sub Supprimer()
    End Interface

    ''' <summary>
    ''' A planned task. Durations are in minutes.
    ''' </summary>
    Public Class Tache
        Public Property Identifiant As Long
        Public Property Identifiant_ERP As String
        Public Property Code_Ressource As String
        Public Property Date_Debut_Tache As Date
        Public Property Date_Debut_Passage As Date
        Public Property Date_Fin_Tache As Date
        Public Property Tache_Planifiee As Boolean
        Public Property Tache_Terminee As Boolean
        Public Property Quantite_Prevue As Double
        Public Property Duree_Passage_Prevue As Integer
        Public Property Ressource As DirectPlanning.claAppRessource
        ''' <summary>The entities of the task by type, 1 being the article.</summary>
        Public ReadOnly Property Entite As New Dictionary(Of Integer, EntiteTache)
    End Class

    Public Class EntiteTache
        Public Property Code As String
        Public Property Libelle As String
        Public ReadOnly Property Zone_Configurable As New Dictionary(Of Integer, Object)
    End Class

End Namespace
