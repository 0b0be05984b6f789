' Working replacement for the EasyIni library, which can't be had here: reads and writes one
' section of an INI file, handing the file format on to the ini-parser package.
Imports IniParser
Imports IniParser.Model

Public Class EasyIni
    Private fFile As String

    Public Property INIAppName As String

    Public Sub New(pFile As String)
        fFile = pFile
    End Sub

    Public Function EasyGetVal(pKey As String) As String
        If Not IO.File.Exists(fFile) Then Return Nothing
        Dim fSection = New FileIniDataParser().ReadFile(fFile)(INIAppName)
        If fSection Is Nothing Then Return Nothing
        Return fSection(pKey)
    End Function

    Public Sub EasySetVal(pKey As String, pValue As String)
        Dim fParser As New FileIniDataParser()
        Dim fData As IniData = If(IO.File.Exists(fFile), fParser.ReadFile(fFile), New IniData())
        fData(INIAppName)(pKey) = pValue
        fParser.WriteFile(fFile, fData)
    End Sub
End Class
