' Plain settings with defaults: output folder, file name, weeks to export and three shift start
' times.
Imports System.Xml.Serialization


Public Class claXMLConfigPlugin_Dranozo02
    Public Property Repertoire_Sortie As String = String.Empty
    Public Property Nom_Fichier As String = String.Empty
    Public Property NbSemainesExport As Integer = 40

    'ex : 06h00
    Public Property DebutFactionMatin As Integer = 6 * 60
    'ex : 14h00
    Public Property DebutFactionApresMidi As Integer = 14 * 60
    'ex : 22h00
    Public Property DebutFactionNuit As Integer = 22 * 60

End Class
