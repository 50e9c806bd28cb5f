' Edits a plugin's export settings (output folder, file name, number of weeks to export and three
' shift start times) in a modal dialog and hands them back as a serialised XML string. Configurer
' takes the current string, fills the labels and loads the fields. Afficher shows the form. The OK
' button validates the folder, then the fields, and only when both pass writes the new XML into
' Configuration. The plugin instance does both checks and supplies the error text.
Imports CalreVo.Kernel

Public Class frmConfigPlugin_Dranozo02
    Implements Interfaces.IDirectPlanningPluginForm

    ''' <summary>
    ''' Used for the labels, for both validation checks and for the error text in Message.
    ''' </summary>
    Private _oPlugin As New claPlugin_Dranozo02

    ''' <summary>
    ''' Holds the input string passed to Configurer. It is replaced only after a successful save, so
    ''' after Cancel the caller reads back what it passed in.
    ''' </summary>
    Public Property Configuration As String Implements Interfaces.IDirectPlanningPluginForm.Configuration
    Private _oXML_Origine As claXMLConfigPlugin_Dranozo02
    Private _oXML_Modifie As claXMLConfigPlugin_Dranozo02

    ''' <summary>
    ''' Created in Configurer, so the folder checks need Configurer to have run first.
    ''' </summary>
    Private _FSManager As ClaFileSystemManager

    Public Sub Configurer(Config As String) Implements Interfaces.IDirectPlanningPluginForm.Configurer
        Configuration = Config

        Me.Text &= " : " & _oPlugin.Libelle
        lbl_Description.Text = _oPlugin.Description
        lbl_Version.Text = "Verion : " & _oPlugin.Version

        _FSManager = New ClaFileSystemManager

        Formulaire_Saisie_Initialiser()

        Formulaire_Saisie_Charger()
    End Sub

    Public Function Afficher() As DialogResult Implements Interfaces.IDirectPlanningPluginForm.Afficher
        Return Me.ShowDialog
    End Function

    Public Sub Supprimer() Implements Interfaces.IDirectPlanningPluginForm.Supprimer
        MyBase.Dispose()
    End Sub

    Private Sub Formulaire_Saisie_Initialiser()
    End Sub

    Private Sub Formulaire_Saisie_Charger()
        Dim oClaIOXML As New claXmlStream

        _oXML_Origine = New claXMLConfigPlugin_Dranozo02
        Try
            ' If the string is empty or malformed, the catch swaps in a fresh instance, so the
            ' fields show that instance's default values instead of failing.
            oClaIOXML.Deserialiser(Me.Configuration, _oXML_Origine)
        Catch ex As Exception
            _oXML_Origine = New claXMLConfigPlugin_Dranozo02
        End Try

        Me.txt_Repertoire.BoxText = _oXML_Origine.Repertoire_Sortie
        Me.txt_Nom_Fichier.BoxText = _oXML_Origine.Nom_Fichier
        Me.txt_NbSemainesExport.Value = _oXML_Origine.NbSemainesExport

        ' Times are stored as minutes and shown as an offset from the control's MinDate. A stored
        ' 390 is added as 390 minutes, and the save step reads TimeOfDay.TotalMinutes back, giving
        ' 390 for 06:30.
        Me.txt_HeureDebutFactionMatin.BoxDate = Me.txt_HeureDebutFactionMatin.MinDate.AddMinutes(_oXML_Origine.DebutFactionMatin)
        Me.txt_HeureDebutFactionApresMidi.BoxDate = Me.txt_HeureDebutFactionApresMidi.MinDate.AddMinutes(_oXML_Origine.DebutFactionApresMidi)
        Me.txt_HeureDebutFactionNuit.BoxDate = Me.txt_HeureDebutFactionNuit.MinDate.AddMinutes(_oXML_Origine.DebutFactionNuit)
    End Sub

    Private Function Formulaire_Saisie_Enregistrer() As Boolean
        ' The folder check runs first and rewrites the box to its UNC form, so the field check
        ' then copies the UNC path. OrElse skips building _oXML_Modifie when the folder fails,
        ' which keeps the Serialiser call below from running on a stale or missing object.
        If Not Formulaire_Controler_Repertoire(True) OrElse Not Formulaire_Controler_Saisie() Then Return False

        Dim oClaIOXML As New claXmlStream

        Configuration = oClaIOXML.Serialiser(_oXML_Modifie)

        Return True
    End Function

    Private Function Formulaire_Controler_Saisie() As Boolean
        ' Rebuilt from the controls on every attempt, so values from an earlier failed attempt
        ' never carry over.
        _oXML_Modifie = New claXMLConfigPlugin_Dranozo02
        _oXML_Modifie.Repertoire_Sortie = Me.txt_Repertoire.BoxText
        _oXML_Modifie.Nom_Fichier = Me.txt_Nom_Fichier.BoxText
        _oXML_Modifie.NbSemainesExport = CInt(Me.txt_NbSemainesExport.Value)

        ' CInt rounds fractional minutes, but seconds are dropped only if the control keeps them.
        _oXML_Modifie.DebutFactionMatin = CInt(txt_HeureDebutFactionMatin.BoxDate.TimeOfDay.TotalMinutes)
        _oXML_Modifie.DebutFactionApresMidi = CInt(txt_HeureDebutFactionApresMidi.BoxDate.TimeOfDay.TotalMinutes)
        _oXML_Modifie.DebutFactionNuit = CInt(txt_HeureDebutFactionNuit.BoxDate.TimeOfDay.TotalMinutes)

        If Not _oPlugin.Controler_Configuration(_oXML_Modifie) Then
            If String.IsNullOrWhiteSpace(_oPlugin.Message) Then
                MessageBox.Show(Me, "Echec du controle de saisie", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(Me, _oPlugin.Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Return False
        End If

        Return True
    End Function

    Private Function Formulaire_Controler_Repertoire(p_muet As Boolean) As Boolean
        Dim REP_UNC As String = ""
        Dim Message As String = String.Empty
        Dim Ok As Boolean = True

        If String.IsNullOrWhiteSpace(Me.txt_Repertoire.BoxText) Then
            Message = "Le répertoire n'est pas renseigné.  Veuillez choisir un chemin valide."
            Ok = False
        End If

        ' When UNC conversion fails, the message depends on whether the path exists locally: an
        ' existing folder is reported as not shared, anything else as an invalid UNC path.
        If Ok AndAlso Not _FSManager.TryConvertToUNC(Me.txt_Repertoire.BoxText, REP_UNC) Then
            If My.Computer.FileSystem.DirectoryExists(Me.txt_Repertoire.BoxText) Then
                Message = "Ce répertoire n'est pas partagé."
            Else
                Message = "Ce répertoire n'est pas un chemin UNC valide."
            End If
            Ok = False
        End If

        If Ok Then
            ' Replaced before the plugin check, so the plugin validates the UNC form and the user
            ' sees the path that will be saved.
            Me.txt_Repertoire.BoxText = REP_UNC
            If Not _oPlugin.Controler_Repertoire(Me.txt_Repertoire.BoxText) Then
                Message = _oPlugin.Message
                Ok = False
            End If
        End If

        If Ok Then
            ' p_muet hides only the success message. Errors are always shown, even during a silent
            ' check at save time.
            If Not p_muet Then MessageBox.Show(Me, "Test réussi. Vous avez l'autorisation d'écrire dans ce répertoire.", "", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return True
        End If

        ' Falls back to a generic text when no step set a message, for example when the plugin
        ' gives no reason.
        If String.IsNullOrWhiteSpace(Message) Then
            MessageBox.Show(Me, "Echec du controle de saisie", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MessageBox.Show(Me, Message, "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If

        Return False
    End Function

    Private Sub txt_Repertoire_LeftButtonClick(sender As Object, e As EventArgs) Handles txt_Repertoire.LeftButtonClick
        If Not System.IO.Directory.Exists(Me.txt_Repertoire.BoxText) Then
            MessageBox.Show(Me, "Le répertoire n'existe pas", "", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            ' Runs asynchronously without waiting. The quotes keep paths with spaces as one
            ' argument.
            Shell("explorer """ & Me.txt_Repertoire.BoxText & """", AppWinStyle.NormalFocus, False)
        End If
    End Sub

    Private Sub txt_Repertoire_RightButtonClick(sender As Object, e As EventArgs) Handles txt_Repertoire.RightButtonClick
        Dim oFolderBrowserDialog As New FolderBrowserDialog

        oFolderBrowserDialog.SelectedPath = Me.txt_Repertoire.BoxText
        oFolderBrowserDialog.Description = "Choisissez le répertoire de sortie des fichiers"

        If oFolderBrowserDialog.ShowDialog = DialogResult.OK Then
            Me.txt_Repertoire.BoxText = oFolderBrowserDialog.SelectedPath
            ' A chosen folder is checked at once, and focus moves to the file name only when it
            ' passes.
            If Formulaire_Controler_Repertoire(True) Then
                Me.txt_Nom_Fichier.Select()
                Me.txt_Nom_Fichier.Focus()
            End If
        End If

        oFolderBrowserDialog = Nothing
    End Sub

    Private Sub btn_Test_Fichier_Click(sender As Object, e As EventArgs) Handles btn_Test_Fichier.Click
        Formulaire_Controler_Repertoire(False)
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The dialog stays open on any validation failure, so the user can correct the input.
        If Me.Formulaire_Saisie_Enregistrer Then
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Closes without touching Configuration, leaving the caller's original string in place.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
