Imports System.IO
Imports System.Xml

Public Module Utilities

    ''' <summary>
    ''' Used when saving a file.  It will continue to increment by 1 until the selected filename
    ''' is available.  It is used when the user wants to save a file in a directory which already has a
    ''' file with the same name
    ''' </summary>
    ''' <param name="fullPath">C:\TestData\Images\logo.jpg</param>
    ''' <returns>C:\TestData\Images\logo (1).jpg</returns>
    ''' <remarks></remarks>
    Function GetUniqueFilepath(ByVal fullPath As String) As String
        ' Tries the original path first, then "name (1)", "name (2)" and so on, always built from
        ' the original base name: if logo.jpg and logo (1).jpg exist, the result is logo (2).jpg
        ' in the same folder.
        Dim count As Integer = 1

        Dim fileNameOnly As String = Path.GetFileNameWithoutExtension(fullPath)
        Dim extension As String = Path.GetExtension(fullPath)
        Dim folderPath As String = Path.GetDirectoryName(fullPath)
        Dim newFullPath As String = fullPath

        While File.Exists(newFullPath)
            Dim tempFileName As String = String.Format("{0} ({1})", fileNameOnly, count)
            count += 1
            newFullPath = Path.Combine(folderPath, tempFileName & extension)
        End While

        Return newFullPath
    End Function

    ''' <summary>
    ''' Uses the same numbering as GetUniqueFilepath but checks an in-memory list instead of the
    ''' disk, ignores case and returns only a file name. With Report.pdf and report (1).PDF in the
    ''' list, Report.pdf becomes Report (2).pdf. A Nothing list throws.
    ''' </summary>
    Function GetUniqueFilename(ByVal filename As String, filenames As List(Of String)) As String
        Dim count As Integer = 1

        Dim fileNameOnly As String = Path.GetFileNameWithoutExtension(filename)
        Dim extension As String = Path.GetExtension(filename)
        Dim newFilename As String = filename

        While filenames.Contains(newFilename, StringComparer.OrdinalIgnoreCase)
            Dim tempFileName As String = String.Format("{0} ({1})", fileNameOnly, count)
            count += 1
            newFilename = tempFileName & extension
        End While

        Return newFilename
    End Function

    ''' <summary>
    ''' Returns the inner text of the root's first direct child named setting. Blank XML, or a
    ''' missing or blank element, gives the defaults for QBAPAccount, showGettingStarted and
    ''' SMTPPort and an empty string for any other name. XML that fails to parse gives an empty
    ''' string even for those three.
    ''' </summary>
    Public Function GetFromOptionXML(optionsXml As String, setting As String) As String
        Dim strReturn As String
        Dim xmlDoc As New Xml.XmlDocument
        Dim xmlE As Xml.XmlElement

        If String.IsNullOrWhiteSpace(optionsXml) Then
            ' set default values as needed
            Select Case setting
                Case "QBAPAccount"
                    strReturn = "Accounts Payable"
                Case "showGettingStarted"
                    strReturn = "1"
                Case "SMTPPort"
                    strReturn = "25"
                Case Else
                    strReturn = ""
            End Select

            Return strReturn
        End If

        Try
            xmlDoc.LoadXml(optionsXml)
            ' Item searches only direct children of the root, so a nested element with this name
            ' is not found.
            xmlE = xmlDoc.DocumentElement().Item(setting)
            ' set default values as needed for legacy orgs prior to version 6.2
            If xmlE Is Nothing OrElse xmlE.InnerText.Trim.Length = 0 Then
                Select Case setting
                    Case "QBAPAccount"
                        strReturn = "Accounts Payable"
                    Case "showGettingStarted"
                        strReturn = "1"
                    Case "SMTPPort"
                        strReturn = "25"
                    Case Else
                        strReturn = ""
                End Select
                Return strReturn
            End If
            strReturn = xmlE.InnerText
        Catch
            strReturn = ""
        End Try

        Return strReturn
    End Function

End Module
