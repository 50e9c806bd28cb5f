' Holds one resource's time and quantity figures for a task on a date, plus a keyed bag of extra
' values that starts empty.
Imports System.Collections.Generic

Public Class DataQuantite
    Public strRessource As String
    Public dteDate As Date
    Public idTache As Long
    Public IdERP As String
    Public tpsReglage As Integer
    Public tpsPassage As Integer
    Public tpsTotal As Integer
    Public qteTotal As Double
    Public TabData As Dictionary(Of String, Object)
    Public Sub New()
        TabData = New Dictionary(Of String, Object)()

    End Sub

End Class
