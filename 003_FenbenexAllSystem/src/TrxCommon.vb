Imports gudusoft.gsqlparser
Imports DevExpress.XtraEditors
Imports System.IO

'** This class is used to store functions or methods that are required by MULTIPLE
'** Fenbenex applications. This process will keep cleanup code and reduce the number of 
'** cTrxCommon functions in existence.

<ComClass(TrxCommon.ClassId, TrxCommon.InterfaceId, TrxCommon.EventsId)> Public Class TrxCommon
   Implements IDisposable
   Public Const ClassId As String = "2f777196-c5c0-410b-b656-71402bd6e263"
   Public Const InterfaceId As String = "d082e633-970c-4e70-965f-fd90059262d2"
   Public Const EventsId As String = "759f1241-9073-4015-b84c-26bfc928371b"

   Private c_oLicenseAttachment As New cLicenseAttachments
   Private disposedValue As Boolean = False        ' To detect redundant calls
   Private c_oConnectionInfo As ConnectionInfo

   Public Function Connection(ByRef oConnectionInfo As ConnectionInfo) As Integer
      '************************************************************************************
      'Pass in a connection class
      '************************************************************************************
      c_oConnectionInfo = oConnectionInfo
      c_oLicenseAttachment.Connection(oConnectionInfo)
      Return goodReturnCode
      'End of Sub
   End Function

   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sSqlStatement"></param>
   ''' <returns></returns> 
   Public Function HanaConvertSingleQuoteParmToStdSqlParm(ByVal sSqlStatement As String) As String
      '*********************************************************************************
      'This method will convert all Macola ES placeholder parms (denoted with a single
      'quote before and after the parm if parms are involved) to standard SQL parms (delimited 
      '@...). If no Macola ES parms are found, then sSqlStatement is simply echoed back.
      '*********************************************************************************
      'New variables have been used to make clear what is a Macola ES parm or variable.
      Dim sFoundMacolaEsParm As String = ""
      Dim sFoundMacolaEsParmWithQuotes As String = ""
      'Cycling logic variables

      Dim sChangeItThisSql As String
      Dim iFoundStartQuotePos As Int16
      Dim iFoundEndQuotePos As Int16
      'Infinite loop check
      Dim iInfiniteCycleCheck As Int16

      sChangeItThisSql = sSqlStatement

      Do While InStr(sChangeItThisSql, "'@") <> 0
         iInfiniteCycleCheck = iInfiniteCycleCheck + 1
         If iInfiniteCycleCheck > 100 Then
            'stop infinite loop
            sChangeItThisSql = sSqlStatement
            Exit Do
         End If
         iFoundStartQuotePos = 0
         iFoundEndQuotePos = 0
         iFoundStartQuotePos = CShort(InStr(sChangeItThisSql, "'@"))
         iFoundEndQuotePos = CShort(InStr(iFoundStartQuotePos + 1, sChangeItThisSql, "'"))
         If iFoundStartQuotePos = 0 Or iFoundEndQuotePos = 0 Then
            Exit Do
         End If
         sFoundMacolaEsParm = sChangeItThisSql.Substring(iFoundStartQuotePos, iFoundEndQuotePos - iFoundStartQuotePos - 1)
         sFoundMacolaEsParmWithQuotes = sChangeItThisSql.Substring(iFoundStartQuotePos - 1, (iFoundEndQuotePos - iFoundStartQuotePos) + 1)
         sChangeItThisSql = System.Text.RegularExpressions.Regex.Replace _
                            (sChangeItThisSql, sFoundMacolaEsParmWithQuotes, sFoundMacolaEsParm, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
      Loop
      Return sChangeItThisSql
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="str"></param>
   ''' <returns></returns>
   Public Function HexStringToBytes(ByVal str As String) As Byte()
      '*****************************************************************************************
      'This function will convert an ecrypted hex string into a binary byte array
      '*****************************************************************************************
      Dim iDisplayStringLen As Integer
      Dim iDisplayBincount As Integer

      iDisplayStringLen = str.Length

      iDisplayBincount = iDisplayStringLen \ 2
      If iDisplayStringLen Mod 2 = 0 Then
         iDisplayBincount = iDisplayBincount - 1
      Else
         str = "0" + str
      End If

      Dim baDisplay(iDisplayBincount) As Byte
      Dim ix As Integer
      For ix = 0 To iDisplayBincount
         baDisplay(ix) = Convert.ToByte(str.Substring(ix * 2, 2), 16)
      Next
      Return baDisplay
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="arr"></param>
   ''' <param name="addSpc"></param>
   ''' <returns></returns>
   Public Function ByteArrayToHex(ByVal arr() As Byte, Optional ByVal addSpc As Boolean = False) As String
      '*****************************************************************************************
      'This function will convert a binary byte array into a hex string
      '*****************************************************************************************
      Dim sb As New System.Text.StringBuilder
      Dim spc As String = String.Empty

      If addSpc = True Then spc = " "

      For i As Integer = 0 To arr.Length - 1
         sb.Append(arr(i).ToString("x2") + spc)
      Next

      Return sb.ToString.TrimEnd
      'End of function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sString1"></param>
   ''' <param name="sString2"></param>
   ''' <returns></returns>
   Public Function AreStrippedDownStringsEqual(ByVal sString1 As String, ByVal sString2 As String) As Boolean
      '*****************************************************************************************
      ' This method will remove all spaces from each string before doing the comparison.
      '*****************************************************************************************
      Dim sStripped1 As String
      Dim sStripped2 As String
      Dim sUpper1 As String
      '************************************************
      If sString1.Trim = "" And sString2.Trim = "" Then
         Return True
      End If


      sStripped1 = sString1.Replace(" ", "")
      sStripped2 = sString2.Replace(" ", "")
      sUpper1 = sStripped1.Trim.ToUpper
      sStripped2 = sStripped2.Trim.ToUpper
      If sUpper1 = sStripped2 Then
         Return True
      Else
         Return False
      End If
      'End of function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="dNumber"></param>
   ''' <returns></returns>
   Public Function NumberOfDecimalPlaces(ByVal dNumber As Double) As Int16
      '*****************************************************************************************
      'This method will return the number of digits after the decimal place
      '*****************************************************************************************
      Dim sStringNumber As String = ""
      sStringNumber = Convert.ToString(dNumber, System.Globalization.CultureInfo.InvariantCulture)

      Dim index As Int16 = CShort(sStringNumber.IndexOf(".") + 1)
      If index = 0 Then
         Return 0
      Else
         Return CShort(sStringNumber.Length - index)
      End If
      'End of function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <returns></returns>
   Public ReadOnly Property Is64BitOS() As Boolean
      '**********************************************************************
      'This function will return if we are on a 64 bit or 32 bit OS
      '**********************************************************************
      Get
         If IntPtr.Size = 8 OrElse InStr(Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles), "x86") > 0 Then
            Return True
         Else
            Return False
         End If
      End Get
   End Property
   ''' <summary>
   ''' Returns user's full name.
   ''' </summary>
   ''' <param name="sUserName">[Required]</param>
   ''' <param name="sRtnFullName">[Required]</param>
   Public Sub GetUserFullName(ByVal sUserName As String, ByRef sRtnFullName As String)
      Try
         Dim lDirectoryEntry As New System.DirectoryServices.DirectoryEntry("WinNT://" & System.Environment.UserDomainName)
         Dim lWindowsUser As DirectoryServices.DirectoryEntry
         'Let's check the login name to see if it exists in AD
         lWindowsUser = lDirectoryEntry.Children.Find(sUserName, "user")
         sRtnFullName = lWindowsUser.Properties.Item("FullName").Value.ToString
      Catch ex As Exception

      End Try
   End Sub
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="eUserSecurityLevel"></param>
   ''' <returns></returns>
   Public Function GetSecurityLevelFullName(ByVal eUserSecurityLevel As OnePlaceEnums.UserSecurityLevel) As String
      '********************************************************************************
      ' Description:    Return a descriptive name for a Security Level enumeration of UserSecurityLevel.
      ' Dependencies:  None
      ' Parameters:     eUserSecurityLevel [Required]
      '                 vbLevel (as OnePlaceEnums.UserSecurityLevel)
      ' Returns:        Security Level Name [String]

      Select Case eUserSecurityLevel
         Case OnePlaceEnums.UserSecurityLevel.Administrator
            Return "Administrator"
         Case OnePlaceEnums.UserSecurityLevel.Developer
            Return "Developer"
         Case OnePlaceEnums.UserSecurityLevel.FenbenexDeveloper
            Return "Fenbenex Developer"
         Case Else
            Return "User"
      End Select
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <returns></returns>
   Public Function GetAllLanguageCodes() As Collection
      '********************************************************************************
      ' This function returns a collection of all language codes
      '********************************************************************************

      Dim colCodes As Collection
      colCodes = New Collection
      colCodes.Add("en_US")
      colCodes.Add("es_CO")
      colCodes.Add("es_ES")
      colCodes.Add("fr_FR")
      colCodes.Add("ja_JP")
      colCodes.Add("zh_CHT")
      colCodes.Add("de_DE")
      colCodes.Add("pt_BR")
      colCodes.Add("nl_BE")
      colCodes.Add("nl")
      colCodes.Add("de_CH")
      colCodes.Add("en_GB")
      colCodes.Add("el")
      colCodes.Add("pt")
      colCodes.Add("sv")
      colCodes.Add("hu")
      colCodes.Add("pl")
      colCodes.Add("ar")
      colCodes.Add("it_IT")
      colCodes.Add("ru")
      Return colCodes

   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sCode"></param>
   ''' <returns></returns>
   Public Function GetLanguageEnumFromCode(ByVal sCode As String) As LanguageCode
      '********************************************************************************
      ' This fucntion returns the two character code from the passed full Language
      ' omits the eRegion parameter
      '********************************************************************************
      Select Case sCode.Trim.ToUpper
         Case "en_US".ToUpper
            Return LanguageCode.en_US
         Case "en-US".ToUpper
            Return LanguageCode.en_US
         Case "es_CO".ToUpper
            Return LanguageCode.es_CO
         Case "es-CO".ToUpper
            Return LanguageCode.es_CO
         Case "es_ES".ToUpper
            Return LanguageCode.es_ES
         Case "es-ES".ToUpper
            Return LanguageCode.es_ES
         Case "fr_FR".ToUpper
            Return LanguageCode.fr_FR
         Case "fr-FR".ToUpper
            Return LanguageCode.fr_FR
         Case "ja_JP".ToUpper
            Return LanguageCode.ja_JP
         Case "ja-JP".ToUpper
            Return LanguageCode.ja_JP
         Case "zh_CHT".ToUpper
            Return LanguageCode.zh_CHT
         Case "zh-CHT".ToUpper
            Return LanguageCode.zh_CHT
         Case "de_DE".ToUpper
            Return LanguageCode.de_DE
         Case "de-DE".ToUpper
            Return LanguageCode.de_DE
         Case "pt_BR".ToUpper
            Return LanguageCode.pt_BR
         Case "pt-BR".ToUpper
            Return LanguageCode.pt_BR
         Case "nl_BE".ToUpper
            Return LanguageCode.nl_BE
         Case "nl-BE".ToUpper
            Return LanguageCode.nl_BE
         Case "nl".ToUpper
            Return LanguageCode.nl
         Case "nl".ToUpper
            Return LanguageCode.nl
         Case "de_CH".ToUpper
            Return LanguageCode.de_CH
         Case "de-CH".ToUpper
            Return LanguageCode.de_CH
         Case "en_GB".ToUpper
            Return LanguageCode.en_GB
         Case "en-GB".ToUpper
            Return LanguageCode.en_GB
         Case "el".ToUpper
            Return LanguageCode.el
         Case "el".ToUpper
            Return LanguageCode.el
         Case "pt".ToUpper
            Return LanguageCode.pt
         Case "pt".ToUpper
            Return LanguageCode.pt
         Case "sv".ToUpper
            Return LanguageCode.sv
         Case "sv".ToUpper
            Return LanguageCode.sv
         Case "hu".ToUpper
            Return LanguageCode.hu
         Case "hu".ToUpper
            Return LanguageCode.hu
         Case "pl".ToUpper
            Return LanguageCode.pl
         Case "pl".ToUpper
            Return LanguageCode.pl
         Case "ar".ToUpper
            Return LanguageCode.ar
         Case "ar".ToUpper
            Return LanguageCode.ar
         Case "it_IT".ToUpper
            Return LanguageCode.it_IT
         Case "it-IT".ToUpper
            Return LanguageCode.it_IT
         Case "ru".ToUpper
            Return LanguageCode.ru
      End Select

      Return LanguageCode.en_US

      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sCode"></param>
   ''' <returns></returns>
   Public Function GetLanguageFromCode(ByVal sCode As String) As String
      '********************************************************************************
      ' This fucntion returns the Full Language string from a Language code
      ' omits the eRegion parameter
      '********************************************************************************
      'ONE of the country based languages
      Select Case sCode.Trim.ToUpper
         Case "en_US".ToUpper
            Return "English"
         Case "es_CO".ToUpper
            Return "Spanish (Latin America)"
         Case "es_ES".ToUpper
            Return "Spanish (Spain)"
         Case "fr_FR".ToUpper
            Return "French"
         Case "ja_JP".ToUpper
            Return "Japanese"
         Case "zh_CHT".ToUpper
            Return "Traditional Chinese"
         Case "de_DE".ToUpper
            Return "German"
         Case "pt_BR".ToUpper
            Return "Portuguese (Brazil)"
         Case "nl_BE".ToUpper
            Return "Dutch (Belgium)"
         Case "nl".ToUpper
            Return "Dutch (Netherlands)"
         Case "de_CH".ToUpper
            Return "German (Switzerland)"
         Case "en_GB".ToUpper
            Return "English (United Kingdom)"
         Case "el".ToUpper
            Return "Greek"
         Case "pt".ToUpper
            Return "Portuguese"
         Case "sv".ToUpper
            Return "Swedish "
         Case "hu".ToUpper
            Return "Hungarian"
         Case "pl".ToUpper
            Return "Polish"
         Case "ar".ToUpper
            Return "Arabic"
         Case "it_IT".ToUpper
            Return "Italian"
         Case "RU".ToUpper
            Return "Russian"
         Case Else
            Return "English"
      End Select
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sLanguage"></param>
   ''' <returns></returns>
   Public Function GetCodeFromLanguage(ByVal sLanguage As String) As Short
      '********************************************************************************
      ' This function will return the corrected language code for the combobox 
      ' comboLanguageCodes
      '*********************************************************************************
      '** SEE frmConfiguration_PreSelectLanguageInComboBox **
      Select Case sLanguage
         Case "English"
            Return 0
         Case "Spanish (Latin America)"
            Return 1
         Case "Spanish (Spain)"
            Return 2
         Case "French"
            Return 3
         Case "Japanese"
            Return 4
         Case "Traditional Chinese"
            Return 5
         Case "German"
            Return 6
         Case "Portuguese (Brazil)"
            Return 7
         Case "Dutch (Belgium)"
            Return 8
         Case "Dutch (Netherlands)"
            Return 9
         Case "German (Switzerland)"
            Return 10
         Case "English (United Kingdom)"
            Return 11
         Case "Greek"
            Return 12
         Case "Portuguese"
            Return 13
         Case "Swedish", "Swedish "
            Return 14
         Case "Hungarian"
            Return 15
         Case "Polish"
            Return 16
         Case "Arabic"
            Return 17
         Case "Italian"
            Return 18
         Case "Russian"
            Return 19
      End Select
      Return 0
      'End of Function
   End Function
   Public Function CreateServerNameStartupXML(ByVal colServerNames As Collection, ByRef sRtnErrMsg As String) As Integer
      '********************************************************************************
      'Description: THIS WILL CREATE OR UPDATE THE STARTUP XML FILE TO CONTAIN 
      '             ON SERVER NAMES
      '********************************************************************************
      Dim sFolderPath As String = ""
      Dim _Row As DataRow = Nothing
      Dim ds As New DataSet
      Dim dt As DataTable = Nothing
      Dim colFromDs As New Collection
      Try
         '**Get the files stored path
         '****
         If GetCommonAppFolder(SettingsFolderType.AgilityRoot, sFolderPath, sRtnErrMsg) <> goodReturnCode Then
            Return badReturnCode
         End If
         '*** 
         '*** Let's see if we have this file
         '*** If we do, then let's find the servers that are listed
         '****
         If IO.File.Exists(sFolderPath & "\Startup.XML") = True Then
            ds.ReadXml(sFolderPath & "\Startup.XML")
            If ds.Tables.Contains("CompanyServers") Then
               dt = ds.Tables("CompanyServers")
               If dt.Columns.Contains("Server") Then
                  For Each _Row In dt.Rows
                     If colFromDs.Contains(_Row("Server").ToString.Trim.ToUpper) = False Then
                        colFromDs.Add(_Row("Server").ToString.Trim.ToUpper, _Row("Server").ToString.Trim.ToUpper)
                     End If
                  Next
               End If
            End If
         End If
         '****
         '**** If we have nothing in the XML file OR the XML file does not exist
         '**** we just deleted it (just in case it had some abnormal data) and 
         '**** start over
         '****
         If colFromDs.Count = 0 Then
            '**** Lets just delete all of the data that we have in our XML
            '**** if any exists
            If IO.File.Exists(sFolderPath & "\Startup.XML") = True Then
               IO.File.Delete(sFolderPath & "\Startup.XML")
            End If
            '**** OK, now that our data file is removed, let's create
            '**** this 
            ds = New DataSet
            dt = New DataTable("CompanyServers")
            dt.Columns.Add("Server")
            Dim dtRow As DataRow = Nothing
            Dim sxServerNames As String = ""
            '*** Now, let's add the asked for server names to a new table
            '*** and then save out the XML
            For Each sxServerNames In colServerNames
               dtRow = dt.NewRow
               dtRow("Server") = sxServerNames
               dt.Rows.Add(dtRow)
            Next
            dt.AcceptChanges()
            ds.Tables.Add(dt)
            ds.WriteXml(sFolderPath & "\Startup.XML")
         Else
            '**** OK, we have a valid Startup.XML file and 
            '**** data inside of it (colFromDs collection)
            '****
            '**** We need to see if we need to add to it ... if our 
            '**** colServerNames collection contains "not active" servers
            '****
            Dim sServerFromFile As String = ""
            Dim sServerFromPassedCollection As String = ""
            Dim bFoundInPassedCollection As Boolean = False
            Dim colAdditionalServersFromXMLFile As New Collection
            '****
            For Each sServerFromFile In colFromDs
               bFoundInPassedCollection = False
               '**** Now let's loop thru the passed in collection and see 
               '**** if this server is also active ... if it is, then we 
               '**** get out of our loop ... otherwise, if no ... we have
               '**** to NOT saves this file name, but after we are done
               '**** ... if any file names were NOT found ... they would have
               '**** to be re-added to the collection to save them!!!
               '****
               For Each sServerFromPassedCollection In colServerNames
                  If sServerFromFile.ToUpper.Trim = sServerFromPassedCollection.ToUpper.Trim Then
                     bFoundInPassedCollection = True
                  End If
               Next
               '*****
               '***** We didnt find the server from the XML file in the 
               '***** passed collection of active servers, so lets add
               '***** this file to our collection of files that we need
               '***** to add back after we recreate the startup file
               '*****
               If bFoundInPassedCollection = False Then
                  colAdditionalServersFromXMLFile.Add(sServerFromFile)
               End If
            Next
            '****
            'Now let's add the server(s) that exists before that are not in the new 
            'collection we are passing in
            '****
            Dim colServersToSave As New Collection
            For Each sServerFromPassedCollection In colServerNames
               colServersToSave.Add(sServerFromPassedCollection)
            Next
            For Each sServerFromFile In colAdditionalServersFromXMLFile
               colServersToSave.Add(sServerFromFile)
            Next
            '*****
            '***** OK, we have added the orginal file set back into our collection
            '***** of file, let's now recreate the XML file and enter the approriate
            '***** server we found from the XML and the passed in collection
            '*****

            '**** Lets just delete all of the data that we have in our XML
            '**** if any exists
            If IO.File.Exists(sFolderPath & "\Startup.XML") = True Then
               IO.File.Delete(sFolderPath & "\Startup.XML")
            End If
            '**** OK, now that our data file is removed, let's create
            '**** this 
            ds = New DataSet
            dt = New DataTable("CompanyServers")
            dt.Columns.Add("Server")
            Dim dtRow As DataRow = Nothing
            '*** Now, let's add the asked for server names to a new table
            '*** and then save out the XML
            For Each sServerFromFile In colServersToSave
               dtRow = dt.NewRow
               dtRow("Server") = sServerFromFile
               dt.Rows.Add(dtRow)
            Next
            dt.AcceptChanges()
            ds.Tables.Add(dt)
            ds.WriteXml(sFolderPath & "\Startup.XML")
         End If
      Catch ex As Exception
         sRtnErrMsg = "CreateServerNameStartupXML:" & ex.Message
         Return badReturnCode
      End Try

   End Function
   ''' <summary>
   ''' Returns or sets the license attachment object.
   ''' </summary>
   Public Property LicenseAttachment As cLicenseAttachments
      '************************************************************************************************
      Get
         LicenseAttachment = c_oLicenseAttachment
      End Get
      Set(cLicAttachment As cLicenseAttachments)
         c_oLicenseAttachment = cLicAttachment
      End Set
   End Property
   ''' <summary>
   ''' This function returns the folder in which a requested file type should be located in the common 
   ''' right folder (most likely 'C:\ProgramData').
   ''' </summary>
   ''' <param name="eFolderType">[Required]</param>
   ''' <param name="sRtnAppFolder">[Required]</param>
   ''' <returns> 0 if success otherwise cErrorHandler.badReturnCode (-1)</returns>
   Public Function GetCommonAppFolder(ByVal eFolderType As SettingsFolderType, ByRef sRtnAppFolder As String, ByRef sRtnErrMsg As String) As Integer
      '********************************************************************************************************************************
      'Description: This function returns the folder in which a requested file type should be located in the folder 'C:\ProgramData'  
      '             (of course, this is only the path on a 64 bit Windows OS, the path on a 32 bit Windows OS may differ).
      'Dependency: None
      'Parameters: sRtnAppFolder [Required]
      '            Returned from function: Function Return Code
      '********************************************************************************************************************************
      Return GetSpecialAppFolder(Environment.SpecialFolder.CommonApplicationData, eFolderType, sRtnAppFolder, sRtnErrMsg)
      'End of Function
   End Function
   ''' <summary>
   ''' This function returns the folder in which a requested file type should be located in the folder 
   ''' 'C:\Users\<username>\AppData\Roaming'.
   ''' </summary>
   ''' <param name="eFolderType">[Required]</param>
   ''' <param name="sRtnAppFolder">[Required]</param>
   ''' <returns> 0 if success otherwise cErrorHandler.badReturnCode (-1)</returns>
   Public Function GetFenbenexAppFolder(ByVal eFolderType As SettingsFolderType, ByRef sRtnAppFolder As String, ByRef sRtnErrMsg As String) As Integer
      '********************************************************************************************************************************
      'Description: This function returns the folder in which a requested file type should be located in the folder 
      '             'C:\Users\<username>\AppData\Roaming' (of course, this is only the path on a 64 bit Windows OS, the path on a 32 bit 
      '             Windows OS may differ).
      'Dependency: None
      'Parameters: sRtnAppFolder [Required]
      '            Returned from function: Function Return Code
      '********************************************************************************************************************************
      Return GetSpecialAppFolder(Environment.SpecialFolder.ApplicationData, eFolderType, sRtnAppFolder, sRtnErrMsg)
      'End of Function
   End Function
   ''' <summary>
   ''' This function returns the folder in which a requested file should be located in the folder specified in parameter 
   ''' eSpecialFolder.
   ''' </summary>
   ''' <param name="eSpecialFolder"></param>
   ''' <param name="eFolderType"></param>
   ''' <param name="sRtnAppFolder"></param>
   ''' <param name="sRtnErrMsg"></param>
   ''' <returns>Returns 0 if success otherwise cErrorHandler.badReturnCode.</returns>
   Public Function GetSpecialAppFolder(ByVal eSpecialFolder As Environment.SpecialFolder, ByVal eFolderType As SettingsFolderType, ByRef sRtnAppFolder As String, ByRef sRtnErrMsg As String) As Integer
      '********************************************************************************************************************************
      'Description:  Returns the folder in which the requested file type should be located in the folder specified in parameter eSpecialFolder.
      'Dependency: None
      'Parameters:  eFolderType  [Required]
      '             eSpecialFolder [Required]
      '             sRtnAppFolder  [Required]
      '             sRtnErrMsg     [Required]
      'Returned from function: Function Return Code
      '********************************************************************************************************************************
      Try
         Dim sPath As String
         'Get Fenbenex Folder Path
         sPath = Environment.GetFolderPath(eSpecialFolder)
         'Does folder exist?
         Dim dirInfo As DirectoryInfo
         dirInfo = New DirectoryInfo(sPath)
         Dim dirSubInfo As DirectoryInfo
         Dim sPathToTest As String = ""
         Dim sFolderToCreate As String = ""
         Select Case eFolderType
            Case SettingsFolderType.Printers
               sPathToTest = sPath & "\Fenbenex\Printers"
               sFolderToCreate = "Fenbenex\Printers"
            Case SettingsFolderType.FenbenexRoot
               sPathToTest = sPath & "\Fenbenex"
               sFolderToCreate = "Fenbenex"
            Case SettingsFolderType.PickpackRoot
               sPathToTest = sPath & "\Fenbenex\PickPack"
               sFolderToCreate = "Fenbenex\PickPack"
            Case SettingsFolderType.DocumentPrinter
               sPathToTest = sPath & "\Fenbenex"
               sFolderToCreate = "Fenbenex"
            Case SettingsFolderType.EmailAttachments
               sPathToTest = sPath & "\Fenbenex\Agility\EmailAttachments"
               sFolderToCreate = "Fenbenex\Agility\EmailAttachments"
            Case SettingsFolderType.Docs
               sPathToTest = sPath & "\Fenbenex\Agility\Docs"
               sFolderToCreate = "Fenbenex\Agility\Docs"
            Case SettingsFolderType.Filters
               sPathToTest = sPath & "\Fenbenex\Agility\Filters"
               sFolderToCreate = "Fenbenex\Agility\Filters"
            Case SettingsFolderType.AgilityRoot
               sPathToTest = sPath & "\Fenbenex\Agility"
               sFolderToCreate = "Fenbenex\Agility"
            Case SettingsFolderType.NextPrevious
               sPathToTest = sPath & "\Fenbenex\Agility\Filters\NextPrevious"
               sFolderToCreate = "Fenbenex\Agility\Filters\NextPrevious"
            Case SettingsFolderType.AgilityExplorer
               sPathToTest = sPath & "\Fenbenex\Agility\Explorer"
               sFolderToCreate = "Fenbenex\Agility\Explorer"
            Case SettingsFolderType.Designer
               sPathToTest = sPath & "\Fenbenex\Agility\Designer"
               sFolderToCreate = "Fenbenex\Agility\Designer"
            Case SettingsFolderType.RepositoryDll
               sPathToTest = sPath & "\Fenbenex\Agility\RepositoryDll"
               sFolderToCreate = "Fenbenex\Agility\RepositoryDll"
            Case SettingsFolderType.AgilityMobile
               sPathToTest = sPath & "\Fenbenex\AgilityMobile"
               sFolderToCreate = "Fenbenex\AgilityMobile"
            Case Else
               sPathToTest = sPath & "\Fenbenex\Agility"
               sFolderToCreate = "Fenbenex\Agility"
         End Select
         If dirInfo.Exists = True Then
            '** Let's try again
            dirSubInfo = New DirectoryInfo(sPathToTest)
            If dirSubInfo.Exists = False Then
               dirInfo.CreateSubdirectory(sFolderToCreate)
            End If
            dirSubInfo = New DirectoryInfo(sPathToTest)
            If dirSubInfo.Exists = False Then
               sRtnErrMsg = "GetFenbenexAppFolder:Can not create Fenbenex Application Data folder"
               Return badReturnCode
            End If
            sPath = dirSubInfo.FullName
            sRtnAppFolder = sPath
         Else
            sRtnErrMsg = "GetFenbenexAppFolder:Can not find your Application Data folder"
            Return badReturnCode
         End If

      Catch ex As Exception
         sRtnErrMsg = "GetFenbenexAppFolder:" & ex.Message
         Return badReturnCode
      End Try
   End Function
   ''' <summary>
   ''' Returns the full name of a Fenbenex package given its short code.
   ''' </summary>
   ''' <param name="ePackageCode"></param>
   ''' <returns>Returns the full name of a Fenbenex package given its short code.</returns>
   Public Function ReturnFullPackageName(ByVal ePackageCode As TrxEnums.FenbenexPackage) As String
      '********************************************************************************
      ' Description:  Returns the full name of a Fenbenex package given its short code.
      ' Dependencies:   
      ' Parameters: ePackageCode    Enum TrxEnums.FenbenexPackage
      ' Returns:        Package Name [String]
      Select Case ePackageCode
         Case TrxEnums.FenbenexPackage.Agility
            Return "Agility"
         Case TrxEnums.FenbenexPackage.AgilityDesigner
            Return "AgilityDesigner"
         Case TrxEnums.FenbenexPackage.Pickpack
            Return "Pickpack"
         Case TrxEnums.FenbenexPackage.PickTickets
            Return "PickTickets"
         Case TrxEnums.FenbenexPackage.PopDesktop
            Return "PopDesktop"
         Case TrxEnums.FenbenexPackage.ShopfloorDesktop
            Return "ShopfloorDesktop"
         Case TrxEnums.FenbenexPackage.FormStudio
            Return "FormStudio"
         Case TrxEnums.FenbenexPackage.PocketES
            Return "PocketESServer"
         Case Else
            Return "Unknown"
      End Select
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sRawSql"></param>
   ''' <param name="iDesiredTopValue"></param>
   ''' <returns></returns>
   Public Function ReturnParsedSqlForTopValues(ByVal sRawSql As String, ByVal iDesiredTopValue As Integer) As String
      '******************************************************************************************
      'This function will take the sql select statement passed
      'and ensure that the select statement returns at most
      'iDesiredTopValue rows (SELECT TOP n).
      '*******************************************************************************
      'created new text parser object
      Dim oParsedSQL As New Top50TextParser
      'set number of records to return
      oParsedSQL.NumberOfRecordsToReturn = iDesiredTopValue
      'use parser to get modified raw sql(with new row restriction syntax)
      sRawSql = oParsedSQL.ReturnParsedSqlForTopValues(sRawSql)
      Return sRawSql
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <returns></returns>
   Public Function ReturnApplicationSkinStyle() As String
      '********************************************************************************
      ' Description:  Returns the default ApplicationSkinStyle.
      ' Dependencies:   
      ' Parameters: None [Required]
      ' Returns:        default ApplicationSkinStyle [String]
      Dim sSkinName As String = "Fenbenex2016"
      Try
         Return sSkinName
      Catch ex As Exception
         Return sSkinName
      End Try
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="bBooleans"></param>
   ''' <returns></returns>
   Public Function GetBooleanTrueCount(ByVal ParamArray bBooleans() As Boolean) As Integer
      '********************************************************************************
      ' Description: Test a set of Boolean values for True
      ' Dependencies:  None
      ' Parameters:   bBooleans (Array of Boolean) [Required]
      ' Returns:      The number of True values found in the Boolean Argument array
      '               given. [Integer]

      Dim iResultInTrue As Integer = 0
      For Each bBoolean As Boolean In bBooleans
         If bBoolean = True Then iResultInTrue += 1
      Next
      Return iResultInTrue
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="eLandedCostType"></param>
   ''' <returns></returns>
   Public Function ReturnLandedCostType(ByVal eLandedCostType As TrxEnums.LandedCostType) As String
      '********************************************************************************
      ' Description:  Returns the short code for the landedcostTypeEnum
      ' Dependencies:   
      ' Parameters: eLandedCostType [Reqired]
      '             Enum TrxEnums.LandedCostType
      ' Returns:  String
      Select Case eLandedCostType
         Case TrxEnums.LandedCostType.InventoryItem
            Return "I"
         Case TrxEnums.LandedCostType.ItemLocation
            Return "L"
         Case TrxEnums.LandedCostType.ItemVendor
            Return "E"
         Case TrxEnums.LandedCostType.Setup
            Return "S"
         Case TrxEnums.LandedCostType.Transit
            Return "T"
         Case TrxEnums.LandedCostType.Vendor
            Return "V"
         Case Else
            Return ""
      End Select
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sTrxName"></param>
   ''' <returns></returns>
   Public Function ReturnKnownFenbenexTrxObject(ByVal sTrxName As String) As String
      '********************************************************************************
      ' Description:  Returns the class name for the passed in well known transaction.
      ' Dependencies:   
      ' Parameters: sTrxName [Reqired]
      '             Short name for a WEll Known Fenbenex supplied transaction
      ' Returns:  String
      'Created classes that we can return a new instance of one of the following 

      Select Case sTrxName.Trim.ToUpper
         Case "PO-RECEIPT"
            Return "Fenbenex.PoTrx.Receipt"
         Case "OE-LINE-CHANGE"
            Return "Fenbenex.Oe.OrderLineChange"
         Case "IM-ISSUE"
            Return "Fenbenex.ImTrx.Issue"
         Case "IM-RECEIPT"
            Return "Fenbenex.ImTrx.Receipt"
         Case "IM-TRANS"
            Return "Fenbenex.ImTrx.Transfer"
         Case "POP-PRODUCTION"
            Return "Fenbenex.PopTrx.ReportProduction"
         Case "POP-MAT-ISSUE"
            Return "Fenbenex.PopTrx.WipIssue"
         Case "POP-MAT-RETURN"
            Return "Fenbenex.PopTrx.WipReturn"
         Case "POP-REL"
            Return "Fenbenex.PopTrx.ReleaseOrder"
         Case "POP-CREATE"
            Return "Fenbenex.PopTrx.CreateOrder"
         Case "POP-CREATE-I"
            Return "Fenbenex.PopTrx.CreateOrder"
         Case "POP-REPRINT"
            Return "Fenbenex.PopTrx.WipReturn"
         Case "POP-CLOSE"
            Return "-1"
         Case "OE-CONFIRM-SHIP"
            Return "Fenbenex.OeTrx.ConfirmShip"
         Case "OE-CONFIRM-BILL"
            Return "Fenbenex.OeTrx.ConfirmBill"
         Case "OE-SELECT-BILLING"
            Return "Fenbenex.OeTrx.SelectForBilling"
         Case "OE-UNCONFIRM-SHIP"
            Return "Fenbenex.OeTrx.UnconfirmShip"
         Case "OE-FILLBO"
            Return "Fenbenex.OeTrx.FillBackorders"
         Case "SF-REPORT"
            Return "Fenbenex.MfgTrx.ActivityTrx"
         Case "SF-MAT-ISSUE"
            Return "Fenbenex.MfgTrx.MaterialIssue"
         Case "SF-MAT-RETURN"
            Return "Fenbenex.MfgTrx.MaterialReturn"
         Case Else
            Return "-1"
      End Select
      'End of Function
   End Function
   ''' <summary>
   ''' Returns numerical value given the string for sViewType
   ''' </summary>
   ''' <param name="sViewType"></param>
   ''' <returns>Numerical value for the passed in string value for sViewType.</returns>
   Public Function ReturnViewType(ByVal sViewType As String) As OnePlaceEnums.ViewTypesEnum
      '********************************************************************************
      ' Description:  Returns Numerical value given string value for a view type.
      ' Dependencies:   
      ' Parameters: sViewType [String]
      ' Returns:        Number

      Select Case sViewType
         Case "ANALYTIC_DASHBOARD"
            Return OnePlaceEnums.ViewTypesEnum.AnalyticDashboard
         Case "SQL_SCRIPT"
            Return OnePlaceEnums.ViewTypesEnum.SqlScript
         Case "OBJ_EVENT"
            Return OnePlaceEnums.ViewTypesEnum.ObjectEvent
         Case "NICELABEL"
            Return OnePlaceEnums.ViewTypesEnum.NiceLabel
         Case "WINFORM"
            Return OnePlaceEnums.ViewTypesEnum.WinForm
         Case "OUTLOOK"
            Return OnePlaceEnums.ViewTypesEnum.OutlookGroup
         Case "BUTTON"
            Return OnePlaceEnums.ViewTypesEnum.Button
         Case "SUMMARY"
            Return OnePlaceEnums.ViewTypesEnum.Summary
         Case "STORED_PROC"
            Return OnePlaceEnums.ViewTypesEnum.StoredProcedure
         Case "DATA_QUERY"
            Return OnePlaceEnums.ViewTypesEnum.DataQuery
         Case "OBJ_TRX"
            Return OnePlaceEnums.ViewTypesEnum.ObjectTransaction
         Case "EXTERNAL"
            Return OnePlaceEnums.ViewTypesEnum.ExternalControl
         Case "EXPLORER"
            Return OnePlaceEnums.ViewTypesEnum.Explorer
         Case "GAUGE"
            Return OnePlaceEnums.ViewTypesEnum.Gauge
         Case "DASHBOARD"
            Return OnePlaceEnums.ViewTypesEnum.Dashboard
         Case "DIALOG"
            Return OnePlaceEnums.ViewTypesEnum.Dialog
         Case "PIVOT"
            Return OnePlaceEnums.ViewTypesEnum.Pivot
         Case "PIVOT_GRAPH"
            Return OnePlaceEnums.ViewTypesEnum.PivotAndGraph
         Case "GRID"
            Return OnePlaceEnums.ViewTypesEnum.Grid
         Case "GRID_DIALOG"
            Return OnePlaceEnums.ViewTypesEnum.GridAndDialog
         Case "HEADER_DETAIL"
            Return OnePlaceEnums.ViewTypesEnum.HeaderDetail
         Case "PANEL"
            Return OnePlaceEnums.ViewTypesEnum.Panel
         Case "GRID_PROCESS"
            Return OnePlaceEnums.ViewTypesEnum.ProcessGrid
         Case "POP_GANTT"
            Return OnePlaceEnums.ViewTypesEnum.PopGantt
         Case "GRAPH"
            Return OnePlaceEnums.ViewTypesEnum.Graph
         Case "SEARCH"
            Return OnePlaceEnums.ViewTypesEnum.Search
         Case "FORM"
            Return OnePlaceEnums.ViewTypesEnum.Form
         Case "CAL"
            Return OnePlaceEnums.ViewTypesEnum.Calendar
         Case "CRYSTAL"
            Return OnePlaceEnums.ViewTypesEnum.Crystal
            ' 09/16/2022
         Case "OE_LINE_GRID"
            Return OnePlaceEnums.ViewTypesEnum.AnalyticDashboard
            ' 09/16/2022
         Case "GANTT"
            Return OnePlaceEnums.ViewTypesEnum.Gantt
         Case "QUICK_SEARCH"
            Return OnePlaceEnums.ViewTypesEnum.QuickSearch
            ' 03/30/2023
         Case Else
            Return OnePlaceEnums.ViewTypesEnum.Grid
      End Select
      'End of Function
   End Function
   ''' <summary>
   ''' Returns the string value for a specified view type.
   ''' </summary>
   ''' <param name="eViewTypes">View type as selected from OnePlaceEnums.ViewTypesEnum values.</param>
   ''' <returns>Returns the string value for a specified view type.</returns>
   Public Function ReturnViewTypeString(ByVal eViewTypes As OnePlaceEnums.ViewTypesEnum) As String
      '********************************************************************************
      ' Description:  Returns string value for a view type.
      ' Dependencies:   
      ' Parameters:   eViewTypes
      ' Returns:        String

      Select Case eViewTypes
         Case OnePlaceEnums.ViewTypesEnum.AnalyticDashboard
            Return "ANALYTIC_DASHBOARD"
         Case OnePlaceEnums.ViewTypesEnum.SqlScript
            Return "SQL_SCRIPT"
         Case OnePlaceEnums.ViewTypesEnum.ObjectEvent
            Return "OBJ_EVENT"
         Case OnePlaceEnums.ViewTypesEnum.NiceLabel
            Return "NICELABEL"
         Case OnePlaceEnums.ViewTypesEnum.WinForm
            Return "WINFORM"
         Case OnePlaceEnums.ViewTypesEnum.Button
            Return "BUTTON"
         Case OnePlaceEnums.ViewTypesEnum.OutlookGroup
            Return "OUTLOOK"
         Case OnePlaceEnums.ViewTypesEnum.Summary
            Return "SUMMARY"
         Case OnePlaceEnums.ViewTypesEnum.StoredProcedure
            Return "STORED_PROC"
         Case OnePlaceEnums.ViewTypesEnum.DataQuery
            Return "DATA_QUERY"
         Case OnePlaceEnums.ViewTypesEnum.ObjectTransaction
            Return "OBJ_TRX"
         Case OnePlaceEnums.ViewTypesEnum.ExternalControl
            Return "EXTERNAL"
         Case OnePlaceEnums.ViewTypesEnum.Explorer
            Return "EXPLORER"
         Case OnePlaceEnums.ViewTypesEnum.Gauge
            Return "GAUGE"
         Case OnePlaceEnums.ViewTypesEnum.Dashboard
            Return "DASHBOARD"
         Case OnePlaceEnums.ViewTypesEnum.Dialog
            Return "DIALOG"
         Case OnePlaceEnums.ViewTypesEnum.Pivot
            Return "PIVOT"
         Case OnePlaceEnums.ViewTypesEnum.PivotAndGraph
            Return "PIVOT_GRAPH"
         Case OnePlaceEnums.ViewTypesEnum.Grid
            Return "GRID"
         Case OnePlaceEnums.ViewTypesEnum.GridAndDialog
            Return "GRID_DIALOG"
         Case OnePlaceEnums.ViewTypesEnum.HeaderDetail
            Return "HEADER_DETAIL"
         Case OnePlaceEnums.ViewTypesEnum.Panel
            Return "PANEL"
         Case OnePlaceEnums.ViewTypesEnum.ProcessGrid
            Return "GRID_PROCESS"
         Case OnePlaceEnums.ViewTypesEnum.PopGantt
            Return "POP_GANTT"
         Case OnePlaceEnums.ViewTypesEnum.Graph
            Return "GRAPH"
         Case OnePlaceEnums.ViewTypesEnum.Search
            Return "SEARCH"
         Case OnePlaceEnums.ViewTypesEnum.Form
            Return "FORM"
         Case OnePlaceEnums.ViewTypesEnum.Calendar
            Return "CAL"
         Case OnePlaceEnums.ViewTypesEnum.Crystal
            Return "CRYSTAL"
         Case OnePlaceEnums.ViewTypesEnum.Gantt
            Return "GANTT"
         Case OnePlaceEnums.ViewTypesEnum.QuickSearch
            Return "QUICK_SEARCH"
         Case Else
            Return "GRID"
      End Select
      'End of Function
   End Function
   Public Function ReturnPackageCode(ByVal eSourceEnum As TrxEnums.Source) As String
      '********************************************************************************
      ' Description:  Returns the source code used for the package 
      '                 (IM) Inventory
      '                 (OE) Order Entry
      '                 (PP) POP 
      '                 (SF) Shopfloor
      '                 (PO) Purchase Order
      ' Dependencies:   
      ' Parameters: TrxEnums.Source [Required]
      ' Returns:        String

      Select Case eSourceEnum
         Case TrxEnums.Source.Inventory
            Return "IM"
         Case TrxEnums.Source.OrderEntry
            Return "OE"
         Case TrxEnums.Source.POP
            Return "PP"
         Case TrxEnums.Source.ShopFloor
            Return "SF"
         Case TrxEnums.Source.PurchaseOrder
            Return "PO"
      End Select
      'End of Select
   End Function
   Public Function ReturnTrxSourceCode(ByVal eSourceEnum As TrxEnums.Source) As String
      '********************************************************************************
      ' Description:  Returns the source code used for the run db 
      '                 (I) Inventory
      '                 (O) Order Entry
      '                 (P) POP 
      '                 (S) Shopfloor
      '                 (R) Purchase Order
      ' Dependencies:   
      ' Parameters: TrxEnums.Source [Required]
      ' Returns:        String

      Select Case eSourceEnum
         Case TrxEnums.Source.Inventory
            Return "I"
         Case TrxEnums.Source.OrderEntry
            Return "O"
         Case TrxEnums.Source.POP
            Return "P"
         Case TrxEnums.Source.ShopFloor
            Return "S"
         Case TrxEnums.Source.PurchaseOrder
            Return "R"
      End Select
      'End of Select
   End Function
   Public Function ReturnDocSourceCode(ByVal eDocSource As TrxEnums.DocumentSource) As String
      '********************************************************************************
      ' Description:  Returns the document source code
      '                 (M) Manufacturing
      '                 (C) Customer Order
      '                 (Space) NA 
      '                 (I) Internal
      '                 (P) Purchase Order
      ' Dependencies:   
      ' Parameters: TrxEnums.DocumentSource [Required]
      ' Returns:        String

      Select Case eDocSource
         Case TrxEnums.DocumentSource.Manufacturing
            Return "M"
         Case TrxEnums.DocumentSource.CustomerOrder
            Return "C"
         Case TrxEnums.DocumentSource.NA
            Return ""
         Case TrxEnums.DocumentSource.Internal
            Return "I"
         Case TrxEnums.DocumentSource.PurchaseOrder
            Return "P"
      End Select
      'End of Select
   End Function
   Public Function ReturnDocType(ByVal eDocType As TrxEnums.DocumentType) As String
      '********************************************************************************
      ' Description:  Returns the document type code
      '                 (P) Physical cyle counts
      '                 (Q) Quantity adjustment 
      '                 (B) Bin adjustment
      '                 (C) Cost adjustment
      '                 (I) Issues 
      '                 (R) Receipts
      '                 (T) Transfer
      ' Dependencies:   
      ' Parameters: TrxEnums.DocumentType [Required]
      ' Returns:        String

      Select Case eDocType
         Case TrxEnums.DocumentType.Allocation
            Return "A"
         Case TrxEnums.DocumentType.BeginningBalance
            Return "H"
         Case TrxEnums.DocumentType.BinAdjustment
            Return "B"
         Case TrxEnums.DocumentType.CostAdjustment
            Return "C"
         Case TrxEnums.DocumentType.Issue
            Return "I"
         Case TrxEnums.DocumentType.OnOrdered
            Return "O"
         Case TrxEnums.DocumentType.PhysicalCycleCount
            Return "P"
         Case TrxEnums.DocumentType.QuantityAdjustment
            Return "Q"
         Case TrxEnums.DocumentType.Receipt
            Return "R"
         Case TrxEnums.DocumentType.ReportedProduction
            Return "Z"
         Case TrxEnums.DocumentType.Transfer
            Return "T"
         Case TrxEnums.DocumentType.LotSerialAdjustment
            Return "L"
         Case TrxEnums.DocumentType.WipIssue
            Return "I"
         Case TrxEnums.DocumentType.SelectForBilling
            Return "F"
      End Select
      'End of Select
   End Function
   Public Function ReturnPackageType(ByVal ePackageType As PickPackEnums.packageTypes) As String
      '********************************************************************************
      ' Description:  Returns display code for a package type:
      '                 Carton - CTN"
      '                 Pallet - PTL"
      ' Dependencies:   PickPackEnums.packageTypes
      ' Parameters:  ePackageType As PickPackEnums.packageTypes
      ' Returns: string

      Select Case ePackageType
         Case PickPackEnums.packageTypes.Carton
            Return "CTN"
         Case PickPackEnums.packageTypes.Pallet
            Return "PTL"
         Case Else
            Return ""
      End Select
      'End of Function
   End Function
   Public Function ReturnFormattedNumber(ByVal dValue As Double, ByVal iNoOfDecimalPlaces As Short) As String
      '********************************************************************************
      Dim sFormattedNumber As String = ""
      Select Case iNoOfDecimalPlaces
         Case 0
            sFormattedNumber = Format(dValue, "0")
         Case 1
            sFormattedNumber = Format(dValue, "0.0")
         Case 2
            sFormattedNumber = Format(dValue, "0.00")
         Case 3
            sFormattedNumber = Format(dValue, "0.000")
         Case 4
            sFormattedNumber = Format(dValue, "0.0000")
         Case 5
            sFormattedNumber = Format(dValue, "0.00000")
         Case 6
            sFormattedNumber = Format(dValue, "0.000000")
         Case Else
            sFormattedNumber = Format(dValue, "0")
      End Select
      Return sFormattedNumber
      '*********************************************************************************
   End Function
   ''' <summary>
   ''' This method compares doubles  that this is 
   ''' valuable for Macola comparisons. And since Macola allows QUITE horrible typing
   ''' in the UI then (horrible for comparison sake), if we need to compare two 
   ''' doubles in our modules (and using the data returned from the DB), we need to 
   ''' round both doubles to the same decimal positions and then do the compare.
   ''' </summary>
   ''' <param name="dValue1">First Value to Check[Required]</param>
   ''' <param name="dValue2">Second Value to Check[Required]</param>
   ''' <param name="iRoundDecimalPostions">To how many decimal points to round numbers too.[Required]</param>
   ''' <param name="dTolerance">Equal variance</param>
   ''' <returns></returns>
   Public Function EqualEnough(ByVal dValue1 As Double, ByVal dValue2 As Double, ByVal iRoundDecimalPostions As Integer, Optional dTolerance As Double = 0.000001) As Boolean
      '********************************************************************************
      dValue1 = System.Math.Round(dValue1, iRoundDecimalPostions)
      dValue2 = System.Math.Round(dValue2, iRoundDecimalPostions)
      Return (System.Math.Abs(dValue1 - dValue2) <= dTolerance)
      'End of Function
   End Function
   ''' <summary>
   ''' This function can be used to compare values with a set tolerance. 
   ''' It handles well inaccuracies due to rounding or incorrectly entered data.
   ''' </summary>
   ''' <param name="dValue1"></param>
   ''' <param name="dValue2"></param>
   ''' <param name="dTolerance"></param>
   ''' <returns></returns>
   Public Function EqualEnough(ByVal dValue1 As Double, ByVal dValue2 As Double, Optional dTolerance As Double = 0.000001) As Boolean
      '********************************************************************************
      Return (System.Math.Abs(dValue1 - dValue2) <= dTolerance)
      'End of Function
   End Function
   ''' <summary>
   ''' Encypts a string and returns an encrypted string.
   ''' </summary>
   ''' <param name="sPassword">String to encrypt [Required]</param>
   ''' <returns>Encrypted String</returns>
   Public Function Encrypt(ByVal sPassword As String) As String
      '********************************************************************************
      Dim sTemp As String = ""
      Dim lLenPassword As Integer
      Dim lLenKey As Integer
      Dim iCounter As Integer
      Dim iCounter2 As Integer
      Dim iSum As Integer
      Dim lChar As Char
      Dim sKey As String = ""
      sKey = "Mikey" 'Key ( Change To Attempt To Prevent BreakIn )

      lLenPassword = Len(sPassword)
      lLenKey = Len(sKey)

      For iCounter = 1 To lLenPassword
         lChar = CChar(Mid$(sPassword, iCounter, 1))
         iSum = 0
         For iCounter2 = 1 To lLenKey
            iSum = iSum + (Asc(Mid$(sKey, iCounter2, 1)) * Asc(lChar))
         Next iCounter2
         sTemp = sTemp & Hex(iSum)
      Next iCounter
      Encrypt = sTemp
      'End of Function
   End Function
   ''' <summary>
   ''' Decrypts a string and returns a decrypted string.
   ''' </summary>
   ''' <param name="sPassword"></param>
   ''' <returns>decrypted string</returns>
   Public Function Decrypt(ByVal sPassword As String) As String
      '***************************************************************************************
      Dim lTemp As Long
      Dim sTemp As String = ""
      Dim iCounter As Integer
      For iCounter = 1 To Len(sPassword) Step 4
         '** OK, now the string is created from the hex coming in
         lTemp = Convert.ToInt64(Mid$(sPassword, iCounter, 4), 16)
         lTemp = CLng(lTemp / 511)
         sTemp = sTemp & Chr(lTemp)
      Next iCounter
      Decrypt = (sTemp.Trim)
      'End Of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="number"></param>
   ''' <param name="num_digits"></param>
   ''' <returns></returns>
   Public Function RoundDown(ByVal number As Double, ByVal num_digits As Integer) As Double
      '*********************************************************************************
      Return (Math.Floor(10 ^ num_digits * number) / 10 ^ num_digits)
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="dNumber"></param>
   ''' <param name="iDigits"></param>
   ''' <returns></returns>
   Public Function RoundDouble(ByVal dNumber As Double, ByVal iDigits As Short) As Double
      '*********************************************************************************
      Return FormatNumber(dNumber, iDigits, TriState.UseDefault, TriState.UseDefault, TriState.False)
      'End of Function
   End Function
   ''' <summary>
   ''' Returns either Progression or ES depnding upon if the PROGRESSION
   ''' database or the Macola ES database is to be connected to.
   ''' </summary>
   ''' <param name="sConnString">[Required]</param>
   ''' <param name="eRtnDataBaseVersion">[Required]</param>
   ''' <param name="sRtnErrMsg">[Required]</param>
   ''' <returns>[Required] Return code 0 if success otherwise -1</returns>
   Public Function CheckDatabaseVersion(ByVal sConnString As String,
                                        ByRef eRtnDataBaseVersion As TrxEnums.MacolaVersion, ByRef sRtnErrMsg As String) As Integer
      '********************************************************************************
      Dim oCicmpyCmd As SqlClient.SqlCommand
      Dim cSqlClient As SqlClient.SqlConnection

      oCicmpyCmd = New SqlClient.SqlCommand("select table_name from INFORMATION_SCHEMA.tables where table_name = 'cicmpy'")
      cSqlClient = New SqlClient.SqlConnection(sConnString)

      Try
         Dim sResult As String
         'Attach the command object to the SQL connection.
         oCicmpyCmd.Connection = cSqlClient
         '**Open the SQL Connection.
         If oCicmpyCmd.Connection.State <> ConnectionState.Open Then oCicmpyCmd.Connection.Open()
         sResult = CStr(oCicmpyCmd.ExecuteScalar() & "").Trim.ToUpper
         If sResult = "cicmpy".ToUpper Then
            eRtnDataBaseVersion = TrxEnums.MacolaVersion.VersionES
         Else
            eRtnDataBaseVersion = TrxEnums.MacolaVersion.Version7x
         End If
      Catch ex As Exception
         '*** Let's return something if we have a problem with our SQL Command
         sRtnErrMsg = "iTrxCommon:CheckDatabaseVersion:" & ex.Message
         Return badReturnCode
      Finally
         '****Close the DB connection.
         cSqlClient.Close()
         '****Dispose of the connection object.
         cSqlClient.Dispose()
      End Try
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sAccountNumber"></param>
   ''' <param name="eAccountSegment"></param>
   ''' <param name="eMacolaVersion"></param>
   ''' <returns></returns>
   Public Function FormatAccountNumber(ByVal sAccountNumber As String, ByVal eAccountSegment As TrxEnums.AccountSegment,
                                       ByVal eMacolaVersion As TrxEnums.MacolaVersion) As String
      '*********************************************************************************
      Dim sFormattedAcct As String = String.Empty

      '** Do we have something to work with?
      '**
      If String.IsNullOrEmpty(sAccountNumber) Then
         Return sFormattedAcct
      End If
      '**
      '** OK, now lets see what database we are server
      '** and adjust the string accordingly
      '**
      If eMacolaVersion = TrxEnums.MacolaVersion.VersionES Then
         If eAccountSegment = TrxEnums.AccountSegment.Account Then
            sFormattedAcct = sAccountNumber.Trim.PadLeft(9, " ")
         Else
            sFormattedAcct = sAccountNumber.Trim.PadRight(8, " ")
         End If
      Else
         sFormattedAcct = sAccountNumber.Trim.PadRight(8, "0")
      End If
      Return sFormattedAcct
      'End of Function
   End Function
   ''' <summary>
   ''' Calculates Macola style ratios by enforcing the decimal places that
   ''' Macola enforces when performs calculations when the ratio
   ''' </summary>
   ''' <param name="dQuantity">Quantity to be ratioed</param>
   ''' <param name="dRatio">Ratio[Required]</param>
   ''' <param name="dRtnConvertedRatio">Return ratioed quantity[Required]</param>
   ''' <param name="sRtnErrMsg">Return error message[Required]</param>
   ''' <returns>Returns goodReturnCode if success otherwise -1</returns>
   Public Function CalculateQuantityRatio(ByVal dQuantity As Double, ByVal dRatio As Double,
                                          ByRef dRtnConvertedRatio As Double, ByRef sRtnErrMsg As String) As Integer
      '*****************************************************************************************
      'BEGIN PSEUDO CODE
      '  Take the quantity coming in and perform the conversion on it
      '  using the decimal positions figure found on the company record
      'END PSEUDO CODE
      '*****************************************************************************************
      Dim iReturnCode As Integer = goodReturnCode
      Dim iCompanyDecimalPositions As Integer = 0
      Try
         iReturnCode = GetCompanyDecimalPositions(iCompanyDecimalPositions, sRtnErrMsg)
         If iReturnCode <> goodReturnCode Then
            sRtnErrMsg = "CalculateQuantityRatio: " & sRtnErrMsg
            Return iReturnCode
         End If
         '** OK, we now know, the decimal position value. Use it to
         '** ratio the passed in quantity
         '***
         dRtnConvertedRatio = System.Math.Round(dQuantity * dRatio, c_oConnectionInfo.DecimalPlacesForQtyTrx)
      Catch ex As Exception
         sRtnErrMsg = "CalculateQuantityRatio: " & ex.Message
         iReturnCode = badReturnCode
      End Try
      Return iReturnCode
      'End of Function
   End Function
   ''' <summary>
   ''' Gets a number of decimal positions that tells us how many decimal positions to have
   ''' when dealing with quantity based transactions
   ''' </summary>
   ''' <param name="iDecimalPositions">[Required]</param>
   ''' <param name="sRtnErrMsg">Return error message[Required]</param>
   ''' <returns>Returns goodReturnCode if success otherwise -1</returns>
   Public Function GetCompanyDecimalPositions(ByRef iDecimalPositions As Integer, ByRef sRtnErrMsg As String) As Integer
      '*****************************************************************************************
      Dim iReturnCode As Integer = goodReturnCode
      Try
         iDecimalPositions = c_oConnectionInfo.DecimalPlacesForQtyTrx
      Catch ex As Exception
         sRtnErrMsg = "GetCompanyDecimalPositions: " & ex.Message
         iReturnCode = badReturnCode
      End Try
      Return iReturnCode
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="eOrderType"></param>
   ''' <returns></returns>
   Public Function ReturnOEOrderType(ByVal eOrderType As TrxEnums.OeOrderTypeEnum) As String
      '********************************************************************************
      ' Description: Return the fixed length single character string for a specified order type.
      ' Parameters:  eOrderType [Required] 
      ' Returns:     String 
      Select Case eOrderType
         Case TrxEnums.OeOrderTypeEnum.Blanket
            Return "B"
         Case TrxEnums.OeOrderTypeEnum.CreditMemo
            Return "C"
         Case TrxEnums.OeOrderTypeEnum.Invoice
            Return "I"
         Case TrxEnums.OeOrderTypeEnum.Master
            Return "M"
         Case TrxEnums.OeOrderTypeEnum.Order
            Return "O"
         Case TrxEnums.OeOrderTypeEnum.Quote
            Return "Q"
         Case Else
            Return "O"
      End Select
      'End of Select
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sOrderType"></param>
   ''' <returns></returns>
   Public Function ReturnOEOrderTypeEnum(ByVal sOrderType As String) As TrxEnums.OeOrderTypeEnum
      '********************************************************************************
      ' Description: Return the Enumerated value for a specified string value.
      ' Parameters:  sOrderType [Required] 
      ' Returns:     Enumerated Value TrxEnums.OeOrderTypeEnum
      Select Case sOrderType
         Case TrxEnums.GetStringValue(TrxEnums.OeOrderTypeEnum.Blanket)
            Return TrxEnums.OeOrderTypeEnum.Blanket
         Case TrxEnums.GetStringValue(TrxEnums.OeOrderTypeEnum.CreditMemo)
            Return TrxEnums.OeOrderTypeEnum.CreditMemo
         Case TrxEnums.GetStringValue(TrxEnums.OeOrderTypeEnum.Invoice)
            Return TrxEnums.OeOrderTypeEnum.Invoice
         Case TrxEnums.GetStringValue(TrxEnums.OeOrderTypeEnum.Master)
            Return TrxEnums.OeOrderTypeEnum.Master
         Case TrxEnums.GetStringValue(TrxEnums.OeOrderTypeEnum.Order)
            Return TrxEnums.OeOrderTypeEnum.Order
         Case TrxEnums.GetStringValue(TrxEnums.OeOrderTypeEnum.Quote)
            Return TrxEnums.OeOrderTypeEnum.Quote
         Case Else
            Return TrxEnums.OeOrderTypeEnum.Order
      End Select
      'End of Select
   End Function
   ''' <summary>
   '''  Format the order number
   ''' </summary>
   ''' <param name="eMacolaVersion"></param>
   ''' <param name="sOrderNo">Order Number</param>
   ''' <returns>sOrderNo</returns>
   Public Shared Function FormatOrderNo(ByVal eMacolaVersion As TrxEnums.MacolaVersion, ByVal sOrderNo As String) As String
      '********************************************************************************
      ' Description:  Format the order No. to ensure the right-most "Order No." layout.
      ' Dependencies:  None
      ' Parameters:  sOrderNo [Required]
      ' Returns:        _Order Number [String] String

      sOrderNo = sOrderNo.Trim
      If eMacolaVersion = TrxEnums.MacolaVersion.VersionES Then
         If IsNumeric(sOrderNo.Trim) Then sOrderNo = sOrderNo.PadLeft(8)
      Else
         sOrderNo = sOrderNo.PadLeft(8, "0")
      End If
      Return sOrderNo
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="sCustomerNo"></param>
   ''' <returns></returns>
   Public Function FormatCustomerNo(ByVal sCustomerNo As String) As String
      '********************************************************************************
      ' Description:  Returns a customer No. number dependent on macola version.
      ' Dependencies:  None
      ' Parameters:  String [Required]
      ' Returns:        Customer Number [String]

      If c_oConnectionInfo Is Nothing Then Return ""
      If c_oConnectionInfo.MacolaVersion = TrxEnums.MacolaVersion.VersionES Then
         sCustomerNo = sCustomerNo.Trim
         If c_oConnectionInfo.RightAlignCustomerEsOnly Then
            sCustomerNo = sCustomerNo.PadLeft(20)
         Else
            '** 09/17/2022
            sCustomerNo = sCustomerNo.PadRight(20)
         End If
      ElseIf IsNumeric(sCustomerNo) Then
         sCustomerNo = sCustomerNo.Trim.PadLeft(12, "0")
      End If
      Return sCustomerNo
      'End of Function
   End Function
   ''' <summary>
   ''' SQL Version of IsPeriodClosed
   ''' </summary>
   ''' <param name="dDate"></param>
   ''' <param name="ePeriodJournalKey"></param>
   ''' <param name="bUseIMCtlCurrentPeriod"></param>
   ''' <param name="bRtnIsPeriodClosed"></param>
   ''' <param name="sRtnErrMsg"></param>
   ''' <returns></returns>
   Public Function IsPeriodClosed(ByVal dDate As Date, ByVal ePeriodJournalKey As TrxEnums.PeriodJournalKey, ByVal bUseIMCtlCurrentPeriod As Boolean,
                                  ByRef bRtnIsPeriodClosed As Boolean, ByRef sRtnErrMsg As String) As Integer
      '*****************************************************************************************
      Dim iReturnCode As Integer = goodReturnCode
      Try
         bRtnIsPeriodClosed = False
         If c_oConnectionInfo.MacolaVersion = TrxEnums.MacolaVersion.VersionES Then
            iReturnCode = IsESPeriodClosed(dDate, ePeriodJournalKey, bRtnIsPeriodClosed, sRtnErrMsg)
         Else
            iReturnCode = IsProgressionPeriodClosed(dDate, ePeriodJournalKey, bUseIMCtlCurrentPeriod, bRtnIsPeriodClosed, sRtnErrMsg)
         End If
      Catch ex As Exception
         sRtnErrMsg = "IsPeriodClosed: " & ex.Message
         iReturnCode = badReturnCode
      End Try
      Return iReturnCode
      'End of Function
   End Function
   ''' <summary>
   ''' Macola Version specific version of IsPeriodClose 
   ''' </summary>
   ''' <param name="dtTrxDate"></param>
   ''' <param name="ePeriodJournalKey"></param>
   ''' <param name="bUseIMCtlCurrentPeriod"></param>
   ''' <param name="bRtnIsPeriodClosed"></param>
   ''' <param name="sRtnErrMsg"></param>
   ''' <returns></returns>
   Public Function IsProgressionPeriodClosed(ByVal dtTrxDate As DateTime, ePeriodJournalKey As TrxEnums.PeriodJournalKey,
                                             ByVal bUseIMCtlCurrentPeriod As Boolean,
                                             ByRef bRtnIsPeriodClosed As Boolean, ByRef sRtnErrMsg As String) As Integer
      '*****************************************************************************************
      Dim iReturnCode As Integer = goodReturnCode
      Dim drPeriodInfo As DataRow = Nothing
      Dim bHasRows As Boolean = False
      Dim oResult As Object = Nothing
      Dim iTrxPeriod As Integer = 0
      Dim iCurrentPeriod As Integer = 0
      Dim iStartYear As Integer = 0
      Dim iEndYear As Integer = 0

      Try
         bRtnIsPeriodClosed = False
         '*** Prepare the transaction.
         Using myCommand As New System.Data.SqlClient.SqlCommand
            myCommand.CommandText = GetProgressionPeriodInformationSQL()
            myCommand.Parameters.Add("@prd_key", SqlDbType.Char, 1).Value = TrxEnums.GetStringValue(ePeriodJournalKey)
            myCommand.Parameters.Add("@trxdate", SqlDbType.DateTime).Value = dtTrxDate

            iReturnCode = c_oConnectionInfo.SqlProcessor.ReturnSingleRow(myCommand, True, drPeriodInfo, bHasRows, sRtnErrMsg)
            If iReturnCode <> goodReturnCode Then
               sRtnErrMsg = "IsProgressionPeriodClosed: " & sRtnErrMsg
               Return iReturnCode
            End If
            '*** Did we find any information for the period key?  If not,
            '*** it is safe to assume that the period is OPEN.
            If bHasRows = False Then
               bRtnIsPeriodClosed = False
               Return goodReturnCode
            Else
               iCurrentPeriod = drPeriodInfo("current_prd")
               '* Retrieve period based on date given
               iTrxPeriod = drPeriodInfo("Period")
            End If
         End Using
         '***
         '*** Let's see what the current period is based on the
         '*** IM control table
         If bUseIMCtlCurrentPeriod = True Then
            Using myCommand As New System.Data.SqlClient.SqlCommand
               myCommand.CommandText = "select curr_prd from imctlfil_sql where im_ctl_key_1 = 1 "
               iReturnCode = c_oConnectionInfo.SqlProcessor.ReturnSingleValue(myCommand, True, oResult, sRtnErrMsg)
               If iReturnCode <> goodReturnCode Then
                  Return iReturnCode
               End If
               iCurrentPeriod = If(oResult Is Nothing OrElse IsDBNull(oResult), 0, oResult)
            End Using
         End If
         '**
         '** Are the requested (based of the trx date) and current periods
         '** in different months?  If so, then they are OBVIOUSLY different 
         '** so, let's check different methods of checking based upon the
         '** different sql period tables
         '**
         If iTrxPeriod <> 0 AndAlso iCurrentPeriod <> iTrxPeriod Then
            '** OK, the months are different, so let's check different, but similar 
            '** Progresison tables to see if the month requested is "closed" or not.
            If iTrxPeriod >= 10 Then
               bRtnIsPeriodClosed = If(IsDBNull(drPeriodInfo("wrnprv_glprdfg_" & iTrxPeriod.ToString)), False, If(drPeriodInfo("wrnprv_glprdfg_" & iTrxPeriod.ToString).ToString.ToUpper = "P", True, False))
            Else
               bRtnIsPeriodClosed = If(IsDBNull(drPeriodInfo("wrnprv_glprd_fg_" & iTrxPeriod.ToString)), False, If(drPeriodInfo("wrnprv_glprd_fg_" & iTrxPeriod.ToString).ToString.ToUpper = "P", True, False))
            End If
         End If
         '** If the period requested is NOT closed and the warns is previous period 
         '** then lets see if the date falls into the correct year.
         If bRtnIsPeriodClosed = False Then
            If drPeriodInfo("warn_or_prev").ToString.ToUpper = "P" Then
               iStartYear = If(IsDBNull(drPeriodInfo("str_dt_" & iCurrentPeriod.ToString)), 9999, CInt(drPeriodInfo("str_dt_" & iCurrentPeriod.ToString).ToString.Substring(0, 4)))
               iEndYear = If(IsDBNull(drPeriodInfo("end_dt_" & iCurrentPeriod.ToString)), 9999, CInt(drPeriodInfo("end_dt_" & iCurrentPeriod.ToString).ToString.Substring(0, 4)))
               bRtnIsPeriodClosed = If(dtTrxDate.Year < iStartYear OrElse dtTrxDate.Year > iEndYear, True, False)
            End If
         End If
      Catch ex As Exception
         sRtnErrMsg = "IsProgressionPeriodClosed: " & ex.Message
         iReturnCode = badReturnCode
      End Try
      Return iReturnCode
      'End of Function
   End Function
   ''' <summary>
   ''' Macola Version specific function to check to see if the month based off the
   ''' passed date parameter is closed. MACOLA has TWO methods of checking to see if
   ''' a period is "closed".
   ''' </summary>
   ''' <param name="dDate">Date to use when checking to see if the associated call month is closed.</param>
   ''' <param name="ePeriodJournalKey">Journal to check</param>
   ''' <param name="bRtnIsPeriodClosed">Is Period closed check returned value.</param>
   ''' <param name="sRtnErrMsg">Error message.</param>
   ''' <returns></returns>
   Public Function IsESPeriodClosed(ByVal dDate As Date, ByVal ePeriodJournalKey As TrxEnums.PeriodJournalKey,
                                    ByRef bRtnIsPeriodClosed As Boolean, ByRef sRtnErrMsg As String) As Integer
      '*****************************************************************************************
      Dim iReturnCode As Integer = goodReturnCode
      Dim oResult As Object = Nothing
      Try
         bRtnIsPeriodClosed = False
         '*** Prepare the transaction.
         Using myCommand As New System.Data.SqlClient.SqlCommand
            myCommand.CommandText = IsESPeriodClosedSQL()
            myCommand.Parameters.Add("@journal", SqlDbType.Char, 30).Value = TrxEnums.GetStringValue(ePeriodJournalKey)
            myCommand.Parameters.Add("@date", SqlDbType.DateTime).Value = dDate
            iReturnCode = c_oConnectionInfo.SqlProcessor.ReturnSingleValue(myCommand, False, oResult, sRtnErrMsg)
            If iReturnCode <> goodReturnCode Then
               sRtnErrMsg = "IsESPeriodClosedSQL: " & sRtnErrMsg
               Return iReturnCode
            End If
            bRtnIsPeriodClosed = CBool(IIf(oResult Is Nothing OrElse IsDBNull(oResult), False, True))
         End Using
      Catch ex As Exception
         sRtnErrMsg = "IsESPeriodClosedSQL: " & ex.Message
         iReturnCode = badReturnCode
      End Try
      Return iReturnCode
   End Function
   ''' <summary>
   ''' Macola ES jpurnal version of the check to see if the requested date has "POSTING" or is valid
   ''' in the Macola GL.
   ''' </summary>
   ''' <returns></returns>
   Private Function IsESPeriodClosedSQL() As String
      '*****************************************************************************************
      Dim sStatement As String = ""
      sStatement = sStatement &
                   "SELECT 1 " & _
                   "FROM   Afgper " & _
                   "WHERE  Afgper.bkjrcode = (SELECT Perdat.bkjrcode " & _
                   "                          FROM   Perdat " & _
                   "                          WHERE  Perdat.bgdatum <= CONVERT(VARCHAR(10), @date, 111) " & _
                   "                                 AND Perdat.eddatum >= CONVERT(VARCHAR(10), @date, 111)) " & _
                   "       AND Afgper.periode = (SELECT Perdat.per_fin " & _
                   "                             FROM   Perdat " & _
                   "                             WHERE  Perdat.bgdatum <= CONVERT(VARCHAR(10), @date, 111) " & _
                   "                                    AND Perdat.eddatum >= CONVERT(VARCHAR(10), @date, 111)) " & _
                   "       AND Afgper.dagbknr = (SELECT Settings.StringValue " & _
                   "                             FROM   Settings " & _
                   "                             WHERE  Settings.SettingGroup = 'eaccount' " & _
                   "                                    AND Settings.SettingName = @Journal)  "
      Return sStatement
      'End of Function
   End Function
   Private Function GetProgressionPeriodInformationSQL() As String
      '*****************************************************************************************
      Dim sStatement As String = ""

      sStatement = sStatement &
                   "select   " & _
                   "    case when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_1 and end_dt_1 then 1 " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_2 and end_dt_2 then 2  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_3 and end_dt_3 then 3  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_4 and end_dt_4 then 4 " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_5 and end_dt_5 then 5  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_6 and end_dt_6 then 6  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_7 and end_dt_7 then 7  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_8 and end_dt_8 then 8  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_9 and end_dt_9 then 9  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_10 and end_dt_10 then 10  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_11 and end_dt_11 then 11  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_12 and end_dt_12 then 12  " & _
                   "         when  cast(convert(varchar,@trxdate, 112) as int) between str_dt_13 and end_dt_13 then 13  " & _
                   "    else 0 " & _
                   "    end as period, * " & _
                   "from    SYPRDFIL_SQL " & _
                   "where   prd_key = @prd_key "

      Return sStatement
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <param name="obj"></param>
   ''' <returns></returns>
   Public Shared Function Serialize(ByVal obj As Object) As System.IO.StringWriter
      '*********************************************************************************
      'BEGIN PSEUDO CODE
      'Purpose of this method is to accept an object as a parameter,
      'determine the type of this object, then serialize the object
      'and its conent to a string
      'END PSEUDO CODE
      '*********************************************************************************
      Dim serializer As New Xml.Serialization.XmlSerializer(obj.GetType())
      Dim writer As Object = New System.IO.StringWriter()
      serializer.Serialize(writer, obj)
      Return writer
      'End of Function
   End Function
   ''' <summary>
   ''' 
   ''' </summary>
   ''' <typeparam name="T"></typeparam>
   ''' <param name="sXML"></param>
   ''' <returns></returns>
   Public Shared Function Deserialize(Of T)(ByVal sXML As String) As T
      '*********************************************************************************
      Dim serializer As New Xml.Serialization.XmlSerializer(GetType(T))

      Return CType(serializer.Deserialize(New System.IO.StringReader(sXML)), T)
      'End of Function
   End Function
   ''' <summary>
   ''' Get or set the prefix for the Fenbenex database used to store fenbenex accessory tables 
   ''' that are used to store data used with in the Run data base
   ''' </summary>
   ''' <param name="eSystemType">Macola or SAP.</param>
   ''' <returns></returns>
   ''' <remarks>
   ''' Note the database names are CONSTANTS that are used across most
   ''' products and should NOT be changed at the "enduser" level without
   ''' prior research on how these database names could extend throughout the
   ''' entire Fenbenex table/stored procedure eco-system.
   ''' </remarks>
   Public Shared Function GetFenbenexDBPrefixForCompanyDB(eSystemType As TrxEnums.SystemType) As String
      '*****************************************************************************************
      Dim sSystemPrefix As String = ""
      '* We cna have different settings based upon the 
      '* underlying system type.
      '* For HANA, the DB Name is FENBENEX , for SQL it is
      '* fenbenex, but we only have to change our code
      '* to work with different system if the names
      '* for the DB's are different
      sSystemPrefix = "[fenbenex].[dbo]"
      Select Case eSystemType
         Case TrxEnums.SystemType.Macola
            sSystemPrefix = "[fenbenex].[dbo]"
         Case TrxEnums.SystemType.SAP
            sSystemPrefix = "[fenbenex].[dbo]"
         Case TrxEnums.SystemType.HANA
            sSystemPrefix = "FENBENEX"
      End Select
      Return sSystemPrefix
      'End of Function
   End Function
   Public Shared Sub WriteWsTrxLog(ByVal oConnectionInfo As ConnectionInfo, ByVal bIsError As Boolean, ByVal sUserName As String, ByVal sApplication As String, ByVal sProcess As String, ByVal sObjectName As String, ByVal sClassName As String, ByVal sMethodName As String, ByVal sSQLStatement As String, ByVal sMessasge As String, ByVal sExtrInfo As String)
      '*********************************************************************************
      ' Description:  Writes a new record to table WsTrxLog and saves all info appropriately.
      ' Dependencies:  None
      ' Parameters:   oConnectionInfo[Required}
      '               bIsError as Boolean[Required]
      '               sUserName as String[Required]
      '               sApplication as String[Required]
      '               sProcess as String[Required]
      '               sObjectName as String[Required]
      '               sClassName as String[Required]
      '               sMethodName as String[Required]
      '               sSQLStatement as String[Required]
      '               sMessasge as String[Required]
      '               sExtrInfo as String[Required]
      Dim sRtnErrMsg As String = ""

      Try
         Dim _oWsTrxLog As WsTrxLog = New WsTrxLog
         _oWsTrxLog.Connection(oConnectionInfo)
         _oWsTrxLog.IsError = bIsError
         _oWsTrxLog.UserName = sUserName
         _oWsTrxLog.Application = sApplication
         _oWsTrxLog.Process = sProcess
         _oWsTrxLog.ObjectName = sObjectName
         _oWsTrxLog.ClassName = sClassName
         _oWsTrxLog.MethodName = sMethodName
         _oWsTrxLog.SqlStatement = sSQLStatement
         _oWsTrxLog.Message = sMessasge

         _oWsTrxLog.ExtraInfo = sExtrInfo
         _oWsTrxLog.Insert(oConnectionInfo.SqlTransactionInUse, sRtnErrMsg)
      Catch ex As Exception
         '** Do nothing, if we fail here, we have bigger problems
         '** this is just a "nice to have" when tracking down Fenbenex DLL errors ... if one exists
      End Try
      'End of Function
   End Sub

   ' IDisposable
   Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      If Not Me.disposedValue Then
         If disposing Then
            c_oLicenseAttachment.Dispose()
         End If
      End If
      Me.disposedValue = True
   End Sub

   Public Sub Dispose() Implements IDisposable.Dispose
      Dispose(True)
      GC.SuppressFinalize(Me)
   End Sub

   ''' <summary>
   ''' Returns hana compatible functions to be used with SqlSelect parsing
   ''' WARNING: This sub should not change the BuiltinFunctionName count in either debug or release mode   
   ''' </summary>
   ''' <param name="HANASyntaxProvider1"></param>
   Public Sub HANAAddBuiltInFunctionsForHANA(HANASyntaxProvider1 As Object)
      '*********************************************************************************
      HANASyntaxProvider1.BuiltinFunctionNames.Add("ifnull")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("isnull")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("current_date")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("getdate")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("substring")

      HANASyntaxProvider1.BuiltinFunctionNames.Add("cast")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("len")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("length")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("convert")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("charindex")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("patindex")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("locate")
      HANASyntaxProvider1.BuiltinFunctionNames.Add("concat")

      '** Added 01/07/2022
      HANASyntaxProvider1.BuiltinFunctionNames.Add("rtrim")

   End Sub

   Private Class Top50TextParser
      Private c_iNumberOfRecordsToReturn As Integer

      Public Sub New()
      End Sub

      Public WriteOnly Property NumberOfRecordsToReturn As Integer
         Set(value As Integer)
            c_iNumberOfRecordsToReturn = value
         End Set
      End Property

      Private Function ReplaceSelect1(ByVal m As System.Text.RegularExpressions.Match) As String
         Return ("SelectXXTop " & c_iNumberOfRecordsToReturn.ToString & " ").ToUpper
      End Function

      Private Function ReplaceSelect2(ByVal m As System.Text.RegularExpressions.Match) As String
         Return ("SelectXXDistinct top " & c_iNumberOfRecordsToReturn.ToString & " ").ToUpper
      End Function

      Public Function ReturnParsedSqlForTopValues(ByVal sRawSql As String) As String
         Dim sSelectDistinctTop As String = "Select Distinct top ".ToUpper
         Dim sSelectDistinct As String = "Select Distinct ".ToUpper
         Dim sSelectTop As String = "Select top ".ToUpper
         Dim sSelect As String = "Select ".ToUpper
         Dim sTopReplacement As String = "SelectXXTop " & c_iNumberOfRecordsToReturn.ToString & " "
         sTopReplacement = sTopReplacement.ToUpper
         Dim sDistinctTopReplacement As String = "SelectXXDistinct top " & c_iNumberOfRecordsToReturn.ToString & " "
         sDistinctTopReplacement = sDistinctTopReplacement.ToUpper
         Dim sDistinctPlaceholder As String = "SelectXXDistinct".ToUpper
         Dim sDistinctRestore As String = "Select Distinct".ToUpper
         Dim sTopPlaceholder As String = "SelectXXTop".ToUpper
         Dim sTopRestore As String = "Select Top".ToUpper
         Dim bContinue As Boolean = True
         Dim iFoundPos As Short = -1
         Dim iSelectPos As Short = 10000
         Dim iSelectDistinctPos As Short = 10000
         Dim iSelectTopPos As Short = 10000
         Dim sTopValue As String = ""
         Dim iRemoveLength As Short = 0
         Dim bReplaced As Boolean = False

         '** SELECT DISTINCT TOP n
         Do Until Not bContinue Or bReplaced
            iFoundPos = CShort(sRawSql.IndexOf(sSelectDistinctTop, StringComparison.OrdinalIgnoreCase))
            iSelectTopPos = CShort(sRawSql.IndexOf(sSelectTop, StringComparison.OrdinalIgnoreCase))
            iSelectDistinctPos = CShort(sRawSql.IndexOf(sSelectDistinct, StringComparison.OrdinalIgnoreCase))
            iSelectPos = CShort(sRawSql.IndexOf(sSelect, StringComparison.OrdinalIgnoreCase))
            If iSelectTopPos >= 0 And iSelectTopPos < iFoundPos Or iSelectDistinctPos >= 0 And iSelectDistinctPos < iFoundPos Or iSelectPos >= 0 And iSelectPos < iFoundPos Then
               Exit Do
            End If
            If iFoundPos >= 0 Then
               bContinue = True
               sTopValue = sRawSql.Substring(iFoundPos + sSelectDistinctTop.Length, 8)
               Do Until IsNumeric(sTopValue) Or sTopValue.Length = 0
                  sTopValue = sTopValue.Substring(0, sTopValue.Length - 1)
               Loop
               If IsNumeric(sTopValue) Then
                  iRemoveLength = CShort(sSelectDistinctTop.Length + 1 + sTopValue.Trim.Length)
                  sRawSql = sRawSql.Remove(iFoundPos, iRemoveLength)
                  sRawSql = sRawSql.Insert(iFoundPos, sDistinctTopReplacement)
               End If
               bReplaced = True
            Else
               bContinue = False
            End If
         Loop

         '** SELECT TOP n
         bContinue = True
         Do Until Not bContinue Or bReplaced
            iFoundPos = CShort(sRawSql.IndexOf(sSelectTop, StringComparison.OrdinalIgnoreCase))
            iSelectDistinctPos = CShort(sRawSql.IndexOf(sSelectDistinct, StringComparison.OrdinalIgnoreCase))
            iSelectPos = CShort(sRawSql.IndexOf(sSelect, StringComparison.OrdinalIgnoreCase))
            If iSelectDistinctPos >= 0 And iSelectDistinctPos < iFoundPos Or iSelectPos < iFoundPos Then
               Exit Do
            End If
            If iFoundPos >= 0 Then
               bContinue = True
               sTopValue = sRawSql.Substring(iFoundPos + sSelectTop.Length, 8)
               Do Until IsNumeric(sTopValue) Or sTopValue.Length = 0
                  sTopValue = sTopValue.Substring(0, sTopValue.Length - 1)
               Loop
               If IsNumeric(sTopValue) Then
                  iRemoveLength = CShort(sSelectTop.Length + 1 + sTopValue.Trim.Length)
                  sRawSql = sRawSql.Remove(iFoundPos, iRemoveLength)
                  sRawSql = sRawSql.Insert(iFoundPos, sTopReplacement)
               End If
               bReplaced = True
            Else
               bContinue = False
            End If
         Loop

         '** SELECT DISTINCT
         bContinue = True
         Do Until Not bContinue Or bReplaced
            iFoundPos = CShort(sRawSql.IndexOf(sSelectDistinct, StringComparison.OrdinalIgnoreCase))
            iSelectPos = CShort(sRawSql.IndexOf(sSelect, StringComparison.OrdinalIgnoreCase))
            If iSelectPos >= 0 And iSelectPos < iFoundPos Then
               Exit Do
            End If
            If iFoundPos >= 0 Then
               bContinue = True
               Dim oRegex As New System.Text.RegularExpressions.Regex(sSelectDistinct, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
               Dim oEvaluator As New System.Text.RegularExpressions.MatchEvaluator(AddressOf ReplaceSelect2)
               sRawSql = oRegex.Replace(sRawSql, oEvaluator, 1)
               bReplaced = True
            Else
               bContinue = False
            End If
         Loop

         '** SELECT
         bContinue = True
         Do Until Not bContinue Or bReplaced
            iFoundPos = CShort(sRawSql.IndexOf(sSelect, StringComparison.OrdinalIgnoreCase))
            If iFoundPos >= 0 Then
               bContinue = True
               Dim oRegex As New System.Text.RegularExpressions.Regex(sSelect, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
               Dim oEvaluator As New System.Text.RegularExpressions.MatchEvaluator(AddressOf ReplaceSelect1)
               sRawSql = oRegex.Replace(sRawSql, oEvaluator, 1)
               bReplaced = True
            Else
               bContinue = False
            End If
         Loop

         sRawSql = Replace(sRawSql, sDistinctPlaceholder, sDistinctRestore)
         sRawSql = Replace(sRawSql, sTopPlaceholder, sTopRestore)
         Return sRawSql
      End Function
   End Class

   Public Enum LanguageCode
      en_US = 0
      es_CO = 1
      es_ES = 2
      fr_FR = 3
      ja_JP = 4
      zh_CHT = 5
      de_DE = 6
      pt_BR = 7
      nl_BE = 8
      nl = 9
      de_CH = 10
      en_GB = 11
      el = 12
      pt = 13
      sv = 14
      hu = 15
      pl = 16
      ar = 17
      it_IT = 18
      ru = 19
      Undefined = 20
   End Enum

   '** The special app folder enums
   Public Enum SettingsFolderType
      Filters = 0 'C:\ProgramData\Fenbenex\Agility\Filters.
      AgilityRoot = 1 'C:\ProgramData\Fenbenex\Agility
      NextPrevious = 2 'C:\ProgramData\Fenbenex\Agility\Filters\NextPrevious
      Designer = 3 'C:\ProgramData\Fenbenex\Agility\Designer
      RepositoryDll = 4 'c:\ProgramData\Fenbenex\Agility\RepositoryDll
      Docs = 5 'C:\ProgramData\Fenbenex\Agility\Docs
      EmailAttachments = 6 'C:\ProgramData\Fenbenex\Agility\EmailAttachments
      DocumentPrinter = 7
      AgilityMobile = 8

      Printers = 18
      PickpackRoot = 21
      FenbenexRoot = 50
      AgilityExplorer = 25
   End Enum
End Class
