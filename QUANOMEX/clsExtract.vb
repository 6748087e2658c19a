Imports System.IO
Imports System.Xml
Imports System.Text
Imports System.Diagnostics.Process
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports CGZipLibrary

Public Class clsExtract

    'Store the form object that has been passed to this
    Private mfrmMain As frmMain

    '-------------------------------------------------------------------------------------------------------

    Public WriteOnly Property frmForm()
        Set(ByVal Value)
            mfrmMain = CType(Value, frmMain)
        End Set
    End Property

    Public Function ExtractFiles(ByVal pstrFileListXML As String, ByVal pstrUT2003Folder As String) As String

        Dim lstrReturn As String = ""
        Dim lobjTempFiles As New clsTemp()
        Dim blnAbortAll As Boolean
        Dim lstrDestination As String
        Dim lstrSource As String
        Dim lstrExtractsFolder As String
        Dim lobjXmlDocFiles As XmlDocument
        Dim lobjXmlNodeExtract As XmlNode
        Dim lstrExtractDir As String 'The folder in extracts directory where we store extracted files
        Dim lstrArchiveFile As String 'The full path of the archive Filename
        Dim lobjXmlNodeFile As XmlNode
        Dim lobjXmlNodeFiles As XmlNodeList
        Dim lobjUnzip As CGUnzipFiles 'Reference to the cg zip library
        Dim lobjStreamOut As StreamReader
        Dim lobjSystemProcess As System.Diagnostics.Process
        Dim lstrSystemOut As String

        'This try catch is important as we may have made some progress installing. Make sure we update the log file regardless
        Try

            'Open the xml document passed to us
            lobjXmlDocFiles = New XmlDocument()
            lobjXmlDocFiles.LoadXml(pstrFileListXML)

            'Now get the source and destination folders
            lobjXmlNodeExtract = lobjXmlDocFiles.SelectSingleNode("/extract")
            lstrSource = lobjXmlNodeExtract.Attributes("source").Value
            If Right(lstrSource, 1) <> "\" Then
                lstrSource = lstrSource & "\"
            End If

            lstrDestination = lobjXmlNodeExtract.Attributes("destination").Value
            If Right(lstrDestination, 1) <> "\" Then
                lstrDestination = lstrDestination & "\"
            End If

            'First get the temp extraction directory
            lstrExtractsFolder = lobjTempFiles.GetTempDir

            'Does the temp directory already exist ?
            If Directory.Exists(lstrExtractsFolder) Then
                If lobjTempFiles.DeleteTempDir(lstrExtractsFolder) Then
                    'Cool, either temp was an old temp folder, or the user said go ahead and delete it
                    Directory.CreateDirectory(lstrExtractsFolder)
                Else
                    'Temp directory existed, but the user said don't delete it
                    blnAbortAll = True
                End If
            Else
                'Doesn't exist, so create it
                Directory.CreateDirectory(lstrExtractsFolder)
            End If

            If blnAbortAll Then
                'Something has happened about a read only file. Maybe the user clicked no to deleting the extracts folder
                GoTo CloseFunction
            End If

            'Get all the files that are marked for extraction
            lobjXmlNodeFiles = lobjXmlNodeExtract.SelectNodes("//file")
            mfrmMain.ProgressBar1.Maximum = lobjXmlNodeFiles.Count
            mfrmMain.ProgressBar1.Value = 0

            'Loop through each XmlNodeFile
            For Each lobjXmlNodeFile In lobjXmlNodeFiles
                'Put together the full filenames
                lstrArchiveFile = lstrSource & lobjXmlNodeFile.Attributes("name").Value
                lstrExtractDir = lstrExtractsFolder & "\" & Path.GetFileNameWithoutExtension(lstrArchiveFile)
                Directory.CreateDirectory(lstrExtractDir)

                Select Case LCase(Path.GetExtension(lstrArchiveFile))
                    Case ".zip"
                        'Unzip all the files into the temp extractions folder

                        lobjUnzip = New CGZipLibrary.CGUnzipFilesClass
                        lobjUnzip.ZipFileName = lstrArchiveFile
                        lobjUnzip.ExtractDir = lstrExtractDir
                        If lobjUnzip.Unzip(Nothing, Nothing) <> 0 Then
                            'Extraction Failed
                            blnAbortAll = True
                        Else
                            lstrReturn += ArchiveNode(lobjXmlNodeFile.Attributes("name").Value)

                            'Now copy the files, remember the where the application is being installed to.
                            'So just append the install dir onto the proposed destination
                            lstrReturn += CopyFiles(lstrExtractDir, lstrDestination, lstrArchiveFile, pstrUT2003Folder)
                            lstrReturn += "</archive>"
                        End If
                        lobjUnzip = Nothing
                    Case ".rar"
                        'Use UnRar to unzip
                        lobjSystemProcess = New System.Diagnostics.Process
                        lobjSystemProcess.StartInfo.FileName = Application.StartupPath & "\Unrar.exe"
                        lobjSystemProcess.StartInfo.Arguments = "e -y -p- """ & lstrArchiveFile & """ """ & lstrExtractDir & """"
                        lobjSystemProcess.StartInfo.UseShellExecute = False
                        lobjSystemProcess.StartInfo.CreateNoWindow = True
                        lobjSystemProcess.StartInfo.RedirectStandardOutput = True
                        lobjSystemProcess.Start()

                        lobjStreamOut = lobjSystemProcess.StandardOutput

                        'Read the whole output, using a StreamReader object
                        lstrSystemOut = lobjStreamOut.ReadToEnd()
                        lobjStreamOut.Close()

                        If Right(lstrSystemOut, 4) = "OK" & vbCrLf Then
                            lstrReturn += ArchiveNode(lobjXmlNodeFile.Attributes("name").Value)

                            'Now copy the files, remember the where the application is being installed to.
                            'So just append the install dir onto the proposed destination
                            lstrReturn += CopyFiles(lstrExtractDir, lstrDestination, lstrArchiveFile, pstrUT2003Folder)
                            lstrReturn += "</archive>"
                        Else
                            blnAbortAll = True
                        End If
                        lobjSystemProcess.WaitForExit()
                    Case Else

                        'Doesn't seem to be an archive, so don't do anything other than copy it
                        'to the extracts folder, so we don't affect the renamed archive recognition
                        File.Copy(lstrArchiveFile, lstrExtractDir & "\" & Path.GetFileName(lstrArchiveFile))
                        lstrReturn += ArchiveNode(lobjXmlNodeFile.Attributes("name").Value)

                        'Now copy the files, remember the where the application is being installed to.
                        'So just append the install dir onto the proposed destination
                        lstrReturn += CopyFiles(lstrExtractDir, lstrDestination, lstrArchiveFile, pstrUT2003Folder)
                        lstrReturn += "</archive>"
                End Select

                If blnAbortAll Then
                    'The extraction didn't work, return the archive node anyway so we can log it
                    lstrReturn += "<archive name=""" & lobjXmlNodeFile.Attributes("name").Value & """ archive=""true"" />"
                    blnAbortAll = False
                End If

                mfrmMain.ProgressBar1.Increment(1)
                mfrmMain.ProgressBar1.Refresh()
            Next lobjXmlNodeFile
CloseFunction:
            lobjTempFiles = Nothing

        Catch Ex As Exception
            MsgBox("An error occurred extracting the selected files." & vbCrLf & _
                "Error Details : " & Ex.Message, MsgBoxStyle.Exclamation)
        Finally

            Dim lstrReturnString As String
            If lstrReturn.Length = 0 Then
                lstrReturnString = "<extracted />"
            Else
                lstrReturnString = "<extracted>"
                lstrReturnString += lstrReturn
                lstrReturnString += "</extracted>"
            End If
            ExtractFiles = Replace(lstrReturnString, "&", "&amp;")
        End Try
    End Function

    Private Function CopyFiles(ByVal pstrInstallDir As String, ByVal pstrDestination As String, ByVal pstrSourceArchive As String, _
        ByVal pstrUT2003Folder As String) As String

        'This is the main file handler. It takes a remote installation dir, and starts examining files
        'It doesn't immediately copy files in a dir, but continues to the next subfolder until its
        'examined all the files in subfolders. Otherwise it would end up only examining root files
        Dim lobjUt2003 As New clsUT2003
        Dim lobjRegistry As New clsRegistry
        Dim lblnConfirm As Boolean = lobjRegistry.GetConfirmReplace
        Dim lstrReturnXml As String
        Dim lstrFile As String
        Dim lblnJustCopy As Boolean
        Dim lblnNoCopy As Boolean
        Dim lstrDir As String
        Dim lstrFileType As String
        Dim lobjFileInfoExisting As FileInfo
        Dim lobjFileInfoNew As FileInfo
        Dim lstrFileConfirmString As String
        Dim lobjShell As clsShell

        For Each lstrFile In Directory.GetFiles(pstrInstallDir)
            'Before we do anything, reset the 'readonly' attribute
            Dim lenAttributes As FileAttributes
            lenAttributes = File.GetAttributes(lstrFile)
            If (lenAttributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                File.SetAttributes(lstrFile, lenAttributes Xor FileAttributes.ReadOnly)
            End If

            lblnJustCopy = False
            lblnNoCopy = False

            'Do various things, depending on file type
            Select Case LCase(Path.GetExtension(lstrFile))
                Case ".ut2"
                    'Just copy
                    lblnJustCopy = True
                Case ".usx"
                    'Just copy
                    lblnJustCopy = True
                Case ".utx"
                    'Just copy
                    lblnJustCopy = True
                Case ".uax"
                    'Just copy
                    lblnJustCopy = True
                Case ".ukx"
                    'Just copy
                    lblnJustCopy = True
                Case ".ogg"
                    'Just copy (if not dedicated server)
                    If Not lobjRegistry.GetServer Then
                        lblnJustCopy = True
                    Else
                        lblnNoCopy = True
                    End If
                Case ".int", ".itt", ".est", ".frt", ".ini"
                    'Merge the maps and players files, but just copy others
                    Select Case LCase(Path.GetFileNameWithoutExtension(lstrFile))
                        Case "xmaps", "xplayers"
                            lstrReturnXml += UpdateIni(lstrFile, pstrDestination)
                        Case Else
                            lblnJustCopy = True
                    End Select
                Case ".u"
                    lblnJustCopy = True
                Case ".upl"
                    lblnJustCopy = True
                Case ".ka"
                    lblnJustCopy = True
                Case ".txt", ".doc"
                    lstrReturnXml += SearchTxt(lstrFile, pstrDestination)
                Case ".jpg", ".bmp"
                    lstrReturnXml += FileNode(lstrFile, "Screenshot", "No")
                Case ".ut2mod"
                    'Launch the mod file
                    lblnJustCopy = False
                    lstrReturnXml += FileNode(lstrFile, "UT2-Mod", "Run")
                    lobjShell = New clsShell
                    lobjShell.LaunchFile(lstrFile, pstrUT2003Folder, Nothing)
                    lobjShell = Nothing
                Case Else
                    'Unknown file type, so leave it well alone
                    lblnNoCopy = True
            End Select

            'Now for file copying etc
            lstrFileType = lobjUt2003.FileType(lstrFile)
            If lblnJustCopy Then
                lstrDir = pstrDestination & lobjUt2003.FileDir(lstrFile) & "\"

                'Easy stuff (copy without renaming). However may need to replace with confirmation
                'If the file exists, ask the user if he wants to replace it.
                If File.Exists(lstrDir & Path.GetFileName(lstrFile)) Then

                    'If it exists, get info on each file
                    lobjFileInfoExisting = New FileInfo(lstrDir & Path.GetFileName(lstrFile))
                    lobjFileInfoNew = New FileInfo(lstrFile)

                    If DateTime.Compare(File.GetLastWriteTime(lstrFile), File.GetLastWriteTime(lstrDir & Path.GetFileName(lstrFile))) < 0 Then
                        'Older file coming in. Ask the user if that's OK.
                        lstrFileConfirmString = Path.GetFileName(lstrFile) & " already exists in the target directory." & vbCrLf & vbCrLf & _
                              "  Existing File : " & Format(lobjFileInfoExisting.Length, "##,##0") & " bytes modified on " & File.GetLastWriteTime(lstrDir & Path.GetFileName(lstrFile)) & vbCrLf & _
                              "  New File : " & Format(lobjFileInfoNew.Length, "##,##0") & " bytes modified on " & File.GetLastWriteTime(lstrFile) & vbCrLf & vbCrLf & _
                              "Replace this file?"

                        'Get the routine to display a dialog conditionally
                        If lblnConfirm Then
                            If MsgBox(lstrFileConfirmString, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
                                lblnNoCopy = True
                            End If
                        End If
                        lstrFileConfirmString = Nothing
                    End If

                    If Not lblnNoCopy Then
                        'Remove any readonly attributes on existing file before copying
                        lenAttributes = File.GetAttributes(lstrDir & Path.GetFileName(lstrFile))
                        If (lenAttributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                            File.SetAttributes(lstrDir & Path.GetFileName(lstrFile), lenAttributes Xor FileAttributes.ReadOnly)
                        End If
                    End If

                    'Clean up resources
                    lenAttributes = Nothing
                    lobjFileInfoNew = Nothing
                    lobjFileInfoExisting = Nothing
                End If

                'lblnNoCopy set during confirmation check for older files (if enabled)
                If lblnNoCopy Then
                    lstrReturnXml += FileNode(lstrFile, lstrFileType, "No")
                Else
                    'If the file already exists, then the backup module should find it. However we still need to add the record
                    'to the file of installed files

                    File.Copy(lstrFile, lstrDir & Path.GetFileName(lstrFile), True)
                    lstrReturnXml += FileNode(lstrFile, lstrFileType, "Yes")

                    'Finally save the target filename in our install log file (in the app folder)
                    LogFile(pstrSourceArchive, lstrDir & Path.GetFileName(lstrFile))
                End If
            ElseIf lblnNoCopy Then
                lstrReturnXml += FileNode(lstrFile, lstrFileType, "No")

            End If
        Next lstrFile
        lobjUt2003 = Nothing
        lobjRegistry = Nothing

        For Each lstrDir In Directory.GetDirectories(pstrInstallDir)
            lstrReturnXml += CopyFiles(lstrDir, pstrDestination, pstrSourceArchive, pstrUT2003Folder)
        Next lstrDir

        CopyFiles = lstrReturnXml
    End Function

    Private Function UpdateIni(ByVal pstrIniFile As String, ByVal pstrDestination As String) As String
        Dim lstrCurrentSection As String
        Dim lobjStream As TextReader
        Dim lstrLine As String
        Dim larrLine(1) As String

        lobjStream = File.OpenText(pstrIniFile)
        lstrLine = lobjStream.ReadLine()
        Do While Not IsNothing(lstrLine)
            If Left(lstrLine, 1) = "[" Then
                lstrCurrentSection = Replace(Replace(lstrLine, "[", ""), "]", "")
            ElseIf Trim(lstrLine) = "" Then
                'Blank line
            ElseIf InStr(1, lstrLine, "=") > 0 Then
                larrLine = New String(1) {}
                larrLine(0) = Left(lstrLine, InStr(1, lstrLine, "=") - 1)
                larrLine(1) = Right(lstrLine, Len(lstrLine) - InStr(1, lstrLine, "="))
                WritePrivateProfileString(lstrCurrentSection, larrLine(0), larrLine(1), pstrDestination & "System\" & Path.GetFileName(pstrIniFile))
            End If

            lstrLine = lobjStream.ReadLine()
        Loop
        lobjStream.Close()
        lobjStream = Nothing

        UpdateIni = FileNode(pstrIniFile, "Config", "Merged")
    End Function

    Private Function GetObjectNode(ByVal pstrSourceValue As String, _
        ByVal pobjXmlSourceSectionNode As XmlNode) As XmlNode

        'Given an xml node containing a configuration sectioned file (.cfg / .ini / .int)
        'and a string containing the content of the object line in a file, return the object
        'node, or nothing if it doesn't exist
        Dim lobjXmlNodeObject As XmlNode
        Dim lintSearch As Integer
        Dim lintFind As Integer
        Dim lobjXmlNodeObjectSet As XmlNodeList
        Dim larrSearchArray() As String
        Dim lstrSearchValue As String
        Dim larrFindArray() As String
        Dim lstrFindValue As String
        Dim lblnMatched As Boolean
        Dim lblnClass As Boolean
        Dim lblnMetaClass As Boolean
        Dim lblnName As Boolean

        lstrSearchValue = Trim(pstrSourceValue)
        If Left(lstrSearchValue, 1) = "(" And Right(lstrSearchValue, 1) = ")" Then
            lstrSearchValue = Mid(lstrSearchValue, 2, Len(lstrSearchValue) - 2)
        End If

        larrSearchArray = lstrSearchValue.Split(New Char() {","c})
        lobjXmlNodeObjectSet = pobjXmlSourceSectionNode.SelectNodes("/line=[@key='object']")

        For Each lobjXmlNodeObject In lobjXmlNodeObjectSet
            lstrFindValue = Trim(lobjXmlNodeObject.Attributes("value").Value)
            If Left(lstrFindValue, 1) = "(" And Right(lstrFindValue, 1) = ")" Then
                lstrFindValue = Mid(lstrFindValue, 2, Len(lstrFindValue) - 2)
            End If
            larrFindArray = lstrFindValue.Split(New Char() {","c})
            lblnClass = False
            lblnMetaClass = False
            lblnName = False
            For lintSearch = 0 To UBound(larrSearchArray)
                For lintFind = 0 To UBound(larrFindArray)
                    lblnMatched = True
                    If lblnMatched = (LCase(larrSearchArray(lintSearch)) = "class" And LCase(larrFindArray(lintFind)) = "class") Then
                        lblnClass = True
                    ElseIf lblnMatched = (LCase(larrSearchArray(lintSearch)) = "metaclass" And LCase(larrFindArray(lintFind)) = "metaclass") Then
                        lblnMetaClass = True
                    ElseIf lblnMatched = (LCase(larrSearchArray(lintSearch)) = "name" And LCase(larrFindArray(lintFind)) = "name") Then
                        lblnName = True
                    End If
                Next lintFind
            Next lintSearch

            If lblnClass And lblnMetaClass And lblnName Then
                GetObjectNode = lobjXmlNodeObject
                GoTo closeFunction
            End If
        Next lobjXmlNodeObject
closeFunction:
        lobjXmlNodeObjectSet = Nothing
    End Function

    Private Function ReadIniToXml(ByVal pstrIniFile As String) As String
        Dim lblnInSection As Boolean
        Dim lstrCurrentSection As String
        Dim lstrLine As String
        Dim lobjStream As TextReader
        Dim larrLine(1) As String
        Dim lobjStreamOut As New MemoryStream
        Dim lobjXmlWriter As New XmlTextWriter(lobjStreamOut, System.Text.Encoding.ASCII)
        lobjXmlWriter.Formatting = Formatting.Indented
        lobjXmlWriter.Indentation = 4

        lobjXmlWriter.WriteStartDocument()
        lobjXmlWriter.WriteStartElement("ini")
        lobjStream = File.OpenText(pstrIniFile)

        lstrLine = lobjStream.ReadLine()
        Do While Not IsNothing(lstrLine)
            If Trim(lstrLine).Length > 0 Then
                If Left(lstrLine, 1) = "[" Then
                    If lblnInSection Then
                        lobjXmlWriter.WriteEndElement()
                        lblnInSection = False
                    End If
                    lstrCurrentSection = Replace(Replace(lstrLine, "[", ""), "]", "")
                    lobjXmlWriter.WriteStartElement("section")
                    lobjXmlWriter.WriteAttributeString("name", lstrCurrentSection)
                    lblnInSection = True
                ElseIf Trim(lstrLine) = "" Then
                    'Blank line
                ElseIf Left(lstrLine, 1) = ";" Then
                    lobjXmlWriter.WriteStartElement("line")
                    lobjXmlWriter.WriteAttributeString("key", "")
                    lobjXmlWriter.WriteAttributeString("value", "")
                    lobjXmlWriter.WriteAttributeString("comment", lstrLine)
                    lobjXmlWriter.WriteEndElement()
                ElseIf InStr(1, lstrLine, "=") > 0 Then
                    larrLine = New String(1) {}
                    larrLine(0) = Left(lstrLine, InStr(1, lstrLine, "=") - 1)
                    larrLine(1) = Right(lstrLine, Len(lstrLine) - InStr(1, lstrLine, "="))
                    lobjXmlWriter.WriteStartElement("line")
                    lobjXmlWriter.WriteAttributeString("key", larrLine(0))
                    lobjXmlWriter.WriteAttributeString("value", larrLine(1))
                    lobjXmlWriter.WriteAttributeString("comment", "")
                    lobjXmlWriter.WriteEndElement()
                End If
            End If

            lstrLine = lobjStream.ReadLine
        Loop

        lobjStream.Close()
        lobjStream = Nothing

        If lblnInSection Then
            lobjXmlWriter.WriteEndElement()
        End If

        lobjXmlWriter.WriteEndDocument()
        lobjXmlWriter.Flush()
        lobjXmlWriter = Nothing

        ReadIniToXml = MemoryStreamToString(lobjStreamOut)
    End Function

    Private Function SearchTxt(ByVal pstrTextFile As String, ByVal pstrDestination As String) As String
        Dim lstrMerged As String
        Dim lstrLine As String
        Dim lobjStream As TextReader
        Dim larrLine(1) As String

        lstrMerged = "No"
        lobjStream = File.OpenText(pstrTextFile)

        lstrLine = lobjStream.ReadLine()
        Do While Not IsNothing(lstrLine)
            If Trim(lstrLine).Length > 0 Then
                If InStr(1, lstrLine, "=") > 0 Then
                    larrLine(0) = Left(lstrLine, InStr(1, lstrLine, "=") - 1)
                    larrLine(1) = Trim(Right(lstrLine, Len(lstrLine) - InStr(1, lstrLine, "=")))
                    If Left(larrLine(1), 1) = """" And Right(larrLine(1), 1) = """" Then
                        If InStr(1, larrLine(1), "Name:") > 0 And InStr(1, larrLine(1), "Age:") > 0 And _
                            InStr(1, larrLine(1), "Race:") > 0 And InStr(1, larrLine(1), "Data:") > 0 Then

                            WritePrivateProfileString("DecoText", larrLine(0), larrLine(1), pstrDestination & "System\XPlayers.INT")
                            lstrMerged = "Merged with XPlayers.INT"
                        End If
                    End If
                End If
            End If

            lstrLine = lobjStream.ReadLine
        Loop

        lobjStream.Close()
        lobjStream = Nothing

        SearchTxt = FileNode(pstrTextFile, "Text File", lstrMerged)
    End Function

    Private Function ArchiveNode(ByVal pstrFilename As String) As String
        ArchiveNode += "<archive name=""" & pstrFilename & """ failed=""false"">"
    End Function

    Private Function FileNode(ByVal pstrFilename As String, ByVal pstrType As String, ByVal pstrInstalled As String) As String
        FileNode += "<file name=""" & Path.GetFileName(pstrFilename) & """ type=""" & pstrType & _
            """ installed=""" & pstrInstalled & """ path=""" & pstrFilename & """ />"
    End Function

    Public Function GetFileList(ByVal pstrFolder As String) As String
        Dim lobjMemStream As New MemoryStream
        Dim lobjXmlWriter As New XmlTextWriter(lobjMemStream, System.Text.Encoding.UTF8)

        lobjXmlWriter.WriteStartDocument()
        lobjXmlWriter.WriteStartElement("files")

        If Directory.Exists(pstrFolder) Then
            IterateDirectoriesForFileList(lobjXmlWriter, pstrFolder, pstrFolder)
        End If

        lobjXmlWriter.WriteEndElement()
        lobjXmlWriter.Flush()

        GetFileList = MemoryStreamToString(lobjMemStream)

        lobjXmlWriter.Close()
        lobjXmlWriter = Nothing

        lobjMemStream.Close()
        lobjMemStream = Nothing
    End Function

    Private Function IterateDirectoriesForFileList(ByVal pobjXmlWriter As XmlWriter, ByVal pstrFolder As String, ByVal pstrRootFolder As String)
        Dim lstrSubFolder As String

        'Get the files in the directory we've been passed
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.zip"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.rar"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.ut2"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.usx"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.utx"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.uax"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.ukx"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.ogg"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.int"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.itt"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.est"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.frt"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.ini"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.u"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.upl"))
        AddFilesToOutXML(pobjXmlWriter, pstrRootFolder, Directory.GetFiles(pstrFolder, "*.ka"))

        For Each lstrSubFolder In Directory.GetDirectories(pstrFolder)
            IterateDirectoriesForFileList(pobjXmlWriter, lstrSubFolder, pstrRootFolder)
        Next lstrSubFolder
    End Function

    Private Function AddFilesToOutXML(ByVal pobjXmlWriter As XmlWriter, ByVal pstrFolder As String, ByVal pstrFiles() As String) As Boolean
        Dim lstrFile As String
        Dim ldatModifiedStamp As DateTime

        For Each lstrFile In pstrFiles
            ldatModifiedStamp = File.GetLastWriteTime(lstrFile)
            lstrFile = Right(lstrFile, Len(lstrFile) - Len(pstrFolder))
            pobjXmlWriter.WriteStartElement("file")
            pobjXmlWriter.WriteAttributeString("sourcename", lstrFile)
            pobjXmlWriter.WriteAttributeString("date", Format(ldatModifiedStamp, "dd MMM yyyy HH:mm"))
            pobjXmlWriter.WriteEndElement()
        Next lstrFile

        AddFilesToOutXML = True
    End Function

    Public Function LogFile(ByVal pstrSourceArchive As String, ByVal pstrDestFile As String) As Boolean
        Dim lobjXmlDocLog As New XmlDocument
        Dim lblnNewLog As Boolean
        Dim lobjXmlNodeArchive As XmlNode
        Dim lobjXmlNodeFile As XmlNode
        Dim lblnAddFile As Boolean

        If File.Exists(Application.StartupPath & "\InstallLog.xml") Then
            'Does already exist a log, so does it contain this filename as an archive?
            lobjXmlDocLog.Load(Application.StartupPath & "\InstallLog.xml")
            lobjXmlNodeArchive = lobjXmlDocLog.SelectSingleNode("/log/archive[@filename=""" & _
                pstrSourceArchive & """]")
            If lobjXmlNodeArchive Is Nothing Then
                'New archive, so create the structure
                lobjXmlNodeArchive = lobjXmlDocLog.DocumentElement.FirstChild.Clone
                lobjXmlNodeFile = lobjXmlNodeArchive.FirstChild.Clone

                'Then clear out the installed file information
                Do While lobjXmlNodeArchive.HasChildNodes
                    lobjXmlNodeArchive.RemoveChild(lobjXmlNodeArchive.FirstChild)
                Loop
                lobjXmlNodeArchive.Attributes("filename").Value = pstrSourceArchive
                lobjXmlNodeArchive.Attributes("installdate").Value = Format(Now(), "dd MMM yyyy HH:mm")

                lblnNewLog = True
                lblnAddFile = True
            Else
                'Existing archive, so look for this filename
                lobjXmlNodeFile = lobjXmlNodeArchive.SelectSingleNode("/log/archive[@filename=""" & _
                    pstrSourceArchive & """]/file[@filename=""" & pstrDestFile & """]")
                If lobjXmlNodeFile Is Nothing Then
                    lblnAddFile = True
                    lobjXmlNodeFile = lobjXmlNodeArchive.FirstChild.Clone
                End If
            End If
        Else
            'No files installed at all, so create a new log with minimal content
            lobjXmlDocLog.LoadXml("<log><archive filename="""" installdate="""">" & _
                "<file filename="""" installdate=""""/></archive></log>")
            lobjXmlNodeArchive = lobjXmlDocLog.DocumentElement.FirstChild
            lobjXmlNodeArchive.Attributes("filename").Value = pstrSourceArchive
            lobjXmlNodeArchive.Attributes("installdate").Value = Format(Now(), "dd MMM yyyy HH:mm")
            lobjXmlNodeFile = lobjXmlNodeArchive.FirstChild
        End If
        lobjXmlNodeFile.Attributes("filename").Value = pstrDestFile
        lobjXmlNodeFile.Attributes("installdate").Value = Format(Now(), "dd MMM yyyy HH:mm")
        If lblnAddFile Then
            lobjXmlNodeArchive.AppendChild(lobjXmlNodeFile)
        End If
        If lblnNewLog Then
            lobjXmlDocLog.DocumentElement.AppendChild(lobjXmlNodeArchive)
        End If
        lobjXmlDocLog.Save(Application.StartupPath & "\InstallLog.xml")
    End Function

    Public Function DeleteLoggedFile(ByVal pstrXML As String) As Boolean
        Dim lobjXmlDoc As New XmlDocument()
        Dim lobjXmlNodeFile As XmlNode

        lobjXmlDoc.LoadXml(pstrXML)
        If lobjXmlDoc.DocumentElement.Name = "archive" Then
            'It's an archive node with children. Check readonly on parent node
            'and delete it
            Dim lenAttributes As FileAttributes
            lenAttributes = File.GetAttributes(lobjXmlDoc.DocumentElement.Attributes(0).Value)
            If (lenAttributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                File.SetAttributes(lobjXmlDoc.DocumentElement.Attributes(0).Value, lenAttributes Xor FileAttributes.ReadOnly)
            End If
            lenAttributes = Nothing
            File.Delete(lobjXmlDoc.DocumentElement.Attributes(0).Value)

            'Now the children
            For Each lobjXmlNodeFile In lobjXmlDoc.FirstChild
                'Check readonly
                lenAttributes = File.GetAttributes(lobjXmlNodeFile.Attributes(0).Value)
                If (lenAttributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                    File.SetAttributes(lobjXmlNodeFile.Attributes(0).Value, lenAttributes Xor FileAttributes.ReadOnly)
                End If
                lenAttributes = Nothing
                File.Delete(lobjXmlNodeFile.Attributes(0).Value)
            Next lobjXmlNodeFile
        Else
            'It's a single file node
            'Check readonly
            Dim lenAttributes As FileAttributes
            lenAttributes = File.GetAttributes(lobjXmlDoc.DocumentElement.Attributes(0).Value)
            If (lenAttributes And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
                File.SetAttributes(lobjXmlDoc.DocumentElement.Attributes(0).Value, lenAttributes Xor FileAttributes.ReadOnly)
            End If
            lenAttributes = Nothing
            File.Delete(lobjXmlDoc.DocumentElement.Attributes(0).Value)
        End If
        lobjXmlDoc = Nothing
    End Function

    Public Function ValidateCacheFiles(ByRef pstrXML As String) As String
        Dim lobjXmlDoc As New XmlDocument
        Dim lobjXmlNodeArchive As XmlNode
        Dim lobjXmlNodeFile As XmlNode

        lobjXmlDoc.LoadXml(pstrXML)

        For Each lobjXmlNodeArchive In lobjXmlDoc.DocumentElement.ChildNodes
            If Not File.Exists(lobjXmlNodeArchive.Attributes(0).Value) Then
                'Archive file has been deleted or moved outside of the app
                lobjXmlNodeArchive.Attributes(1).Value = "Uninstalled"
            End If

            For Each lobjXmlNodeFile In lobjXmlNodeArchive.ChildNodes
                If Not File.Exists(lobjXmlNodeFile.Attributes(0).Value) Then
                    'File has been deleted or moved outside of the app
                    'Basically, we can't uninstall it by this method
                    lobjXmlNodeFile.Attributes(1).Value = "Uninstalled"
                End If

            Next lobjXmlNodeFile
        Next lobjXmlNodeArchive

        ValidateCacheFiles = lobjXmlDoc.OuterXml
        lobjXmlDoc = Nothing
    End Function

    Public Function DeleteArchive(ByVal pstrXML As String) As Boolean
        Dim lobjXmlDoc As New XmlDocument
        Dim lobjXmlNodeSet As XmlNodeList
        Dim lobjXmlNode As XmlNode

        lobjXmlDoc.LoadXml(pstrXML)

        'Check for any delete commands against archives that just haven't been deleted,
        'not touching the installed files. The caller of this function (cacheXmlToInXml
        'in frmMain) will add file phantom nodes for archives

        lobjXmlNodeSet = lobjXmlDoc.SelectNodes("//archive/delete")
        If lobjXmlNodeSet.Count > 0 Then
            For Each lobjXmlNode In lobjXmlNodeSet
                If File.Exists(lobjXmlNode.Attributes("file").Value) Then
                    File.Delete(lobjXmlNode.Attributes("file").Value)
                End If
            Next lobjXmlNode
        End If

        lobjXmlNodeSet = Nothing
        lobjXmlDoc = Nothing
    End Function

End Class
