' Sorts tasks by resource code, then by start date for tasks on the same resource; a missing task
' sorts before a present one.
Imports System.Collections.Generic
Imports Interfaces

Public Class tacheComparer
    Implements IComparer(Of Tache)
    Public Function Compare(x As Tache, y As Tache) As Integer Implements IComparer(Of Tache).Compare
        Dim retour As Integer = -1
        If x Is Nothing Then
            retour = -1
        Else
            If y Is Nothing Then
                retour = 1
            Else
                If x.Code_Ressource = y.Code_Ressource Then
                    ' On the same resource, the earlier start date comes first.
                    retour = x.Date_Debut_Tache.CompareTo(y.Date_Debut_Tache)
                Else
                    ' For different resources, the resource code alone decides the order.
                    retour = x.Code_Ressource.CompareTo(y.Code_Ressource)
                End If
            End If
        End If
        Return retour
    End Function
End Class
