' Stand-in for the host program's planning data (namespace DirectPlanning): a resource and the
' working intervals of its calendar, as the host hands them over.
Namespace DirectPlanning

    ''' <summary>
    ''' An interval of a day, in minutes after midnight (Fin 1440 is the end of the day).
    ''' </summary>
    Public Class claAppIntervalCalendrier
        Public Property Debut As Integer
        Public Property Fin As Integer
        Public Property Travailler As Boolean
    End Class

    Public Class claAppRessource
        Public Property Code As String
        ''' <summary>The resource's working calendar: the intervals of each day of the week.</summary>
        Public ReadOnly Property Calendrier As New Dictionary(Of DayOfWeek, List(Of claAppIntervalCalendrier))

        ''' <summary>
        ''' The intervals of the calendar for the day of p_Date; none for a day it does not list.
        ''' </summary>
        Public Overridable Function getPlageHoraireJour(p_Date As Date) As List(Of claAppIntervalCalendrier)
            Dim l_Plages As List(Of claAppIntervalCalendrier) = Nothing
            If Calendrier.TryGetValue(p_Date.DayOfWeek, l_Plages) Then
                Return New List(Of claAppIntervalCalendrier)(l_Plages)
            End If
            Return New List(Of claAppIntervalCalendrier)
        End Function
    End Class

End Namespace
