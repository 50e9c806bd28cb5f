' Stand-in for the vendor's kernel library (namespace CalreVo.Kernel): XML streams, the CSV
' writer, date and file tools and the UNC conversion, with only the members the plug-in calls.
Namespace CalreVo.Kernel

    Public Class claXmlStream
        Public Function Serialiser(p_obj As Object) As String
            Using l_Writer As New StringWriter
                Dim l_Serializer As New XmlSerializer(p_obj.GetType)
                l_Serializer.Serialize(l_Writer, p_obj)
                Return l_Writer.ToString
            End Using
        End Function

        ''' <summary>
        ''' Replaces the caller's object by the one that p_xml holds; throws when p_xml is not one.
        ''' </summary>
        Public Sub Deserialiser(Of T)(p_xml As String, ByRef p_obj As T)
            Using l_Reader As New StringReader(p_xml)
                Dim l_Serializer As New XmlSerializer(GetType(T))
                p_obj = CType(l_Serializer.Deserialize(l_Reader), T)
            End Using
        End Sub
    End Class

    Public Class claCsvStreamWriter
        Inherits StreamWriter

        Public Property ReplaceSeparatorInValues As Boolean

        Public Sub New(p_Path As String, p_Separateur As String, p_Encoding As Text.Encoding, p_Append As Boolean)
            MyBase.New(p_Path, p_Append, p_Encoding)
        End Sub
    End Class

    Public NotInheritable Class DateTimeTools
        ''' <summary>
        ''' The Monday of p_Date's week, at midnight.
        ''' </summary>
        Public Shared Function GetFirstDayOfWeek(p_Date As Date) As Date
            Return p_Date.Date.AddDays(-((p_Date.DayOfWeek + 6) Mod 7))
        End Function
    End Class

    Public NotInheritable Class FileTools
        ''' <summary>
        ''' Writes p_Path and removes it again: True when both work.
        ''' </summary>
        Public Shared Function CanWrite(p_Path As String) As Boolean
            Try
                File.WriteAllText(p_Path, String.Empty)
                File.Delete(p_Path)
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

    Public Class ClaFileSystemManager
        ''' <summary>
        ''' A UNC path (\\server\share\... or //server/share/...), or a local folder that exists,
        ''' gets the UNC form that this machine reaches: //server/share/..., where a local folder's
        ''' first two levels stand for server and share. A UNC path needs both, so a folder less
        ''' than two levels deep is not shared; a path that is neither can't be converted.
        ''' </summary>
        Public Function TryConvertToUNC(p_Path As String, ByRef p_UNC As String) As Boolean
            Dim l_UNC As Boolean = p_Path.StartsWith("\\") OrElse p_Path.StartsWith("//")
            If Not l_UNC AndAlso Not (Path.IsPathRooted(p_Path) AndAlso Directory.Exists(p_Path)) Then Return False
            Dim l_Niveaux As String() = If(l_UNC, p_Path, Path.GetFullPath(p_Path)).Split({"\"c, "/"c}, StringSplitOptions.RemoveEmptyEntries)
            If l_Niveaux.Length < 2 Then Return False
            p_UNC = "//" & String.Join("/", l_Niveaux)
            Return True
        End Function
    End Class

End Namespace
