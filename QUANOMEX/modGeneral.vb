' Reads a memory stream's entire content as text from the start; closing the reader also closes
' the stream.
Imports System.IO

Module modGeneral

#Region "General Utilities"

    Function MemoryStreamToString(ByVal pobjStream As MemoryStream) As String
        pobjStream.Position = 0 ' Rewind
        Dim mobjStreamReader As New StreamReader(pobjStream)
        MemoryStreamToString = mobjStreamReader.ReadToEnd
        mobjStreamReader.Close()
    End Function

#End Region

End Module
