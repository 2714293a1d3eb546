Imports System.DirectoryServices
Imports System.DirectoryServices.ActiveDirectory
Imports System.Security.Principal


''' <summary>
''' Directory helpers shared by the forms. Printer assignments are stored as pipe-separated group
''' GUIDs in a configurable attribute on user and computer accounts, and the default printer is the
''' single GUID written in uppercase.
''' </summary>
Module PopulatePrinters


    ''' <summary>
    ''' Used by FrmMain to remove one or all printers from a user or computer.
    ''' </summary>
    ''' <param name="strGuid"></param>
    ''' <param name="SAMAccountName"></param>
    ''' <param name="ComputerAtt"></param>
    ''' <returns></returns>
    Public Function RemoveAttrib(ByVal strGuid As String, ByVal SAMAccountName As String, ByVal ComputerAtt As Boolean) As Boolean
        Dim DirEntry As DirectoryEntry
        Dim DirEntry2 As DirectoryEntry

        Dim intLoop As Integer

        Dim strValues As String
        Dim strAccountPath As String = ""
        Dim strNewValues As String = ""
        Dim strUserName As String = ""
        If Not ComputerAtt Then
            Try
                Dim userADAttribute As String
                Dim userDomain As String
                'get the user printers attribute
                userADAttribute = GlobalVar.PGProperties.UserADAttribute
                'get the users domain
                userDomain = GetUserDomain(SAMAccountName)

                'Make sure there was an attribute returned
                If userADAttribute <> "" Then
                    'connect to this domain
                    DirEntry2 = New DirectoryEntry("LDAP://" & userDomain)
                    'get just the login name
                    strUserName = GetUserName(SAMAccountName)

                    'get the properties from the user account
                    Dim strFilter As String = "(SAMAccountName=" & EscapeLdapFilterValue(strUserName) & ")"
                    Dim objUserSearcher As New DirectorySearcher(DirEntry2, strFilter)
                    'we only need the one attribute

                    objUserSearcher.PropertiesToLoad.Add(userADAttribute)
                    'Only the first match
                    Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
                    'if there is no user match then results will be empty
                    If Not IsNothing(objSearchResult) Then
                        'get the value in the attribute
                        strValues = objSearchResult.GetDirectoryEntry.Properties(userADAttribute).Value

                        'path to the user account
                        strAccountPath = objSearchResult.GetDirectoryEntry.Path

                        'split the value into the array
                        Dim arrValues As String() = strValues.Split("|")

                        'loop through and remove this value 
                        For intLoop = 0 To UBound(arrValues)
                            ' The comparison ignores case so the entry is removed whether or not
                            ' it is the uppercase default. For example, stored "AB…|cd…" with
                            ' "ab…" passed leaves "cd…".
                            If UCase(arrValues(intLoop)) <> UCase(strGuid) Then
                                strNewValues = strNewValues & arrValues(intLoop) & "|"
                            End If
                        Next

                        'get rid of extra delimitors
                        If strNewValues.Length > 2 Then strNewValues = strNewValues.Remove(strNewValues.Length - 1)
                        ' If no entries are left, the attribute is set to Nothing, which clears it
                        ' instead of writing an empty string.
                        If strNewValues.Length = 0 Then strNewValues = Nothing

                        'dispose of search
                        objUserSearcher.Dispose()

                        'connect and make change
                        DirEntry = New DirectoryEntry(strAccountPath, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                        ' The search used the current credentials, but the write uses the
                        ' configured client account, so that account needs write rights on the
                        ' attribute.
                        DirEntry.Properties(userADAttribute).Value = strNewValues
                        DirEntry.CommitChanges()
                        DirEntry.Dispose()

                        'dispose of connection
                        DirEntry2.Dispose()
                        objUserSearcher.Dispose()
                        objSearchResult = Nothing
                        'we are good
                        Return True
                    Else
                        'no one there so dispose of search
                        objUserSearcher.Dispose()
                    End If
                End If
                ' Reached when the attribute is not configured or no account matches.
                Return False
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error Removing User Printers")
                Return False
            End Try
        Else
            'get computer Printers
            Try
                Dim CompADAttribute As String
                Dim compDomain As String

                'get the comptuer attribute
                CompADAttribute = GlobalVar.PGProperties.ComputerADAttribute
                'get the computer domain
                compDomain = GetComputerDomain()

                If CompADAttribute <> "" Or compDomain.Length = 0 Then

                    'make sure we have a valid computer to get printers for
                    If FrmMain.TabControl1.SelectedTab Is FrmMain.TabPage2 Then
                        'connect to this domain
                        DirEntry2 = New DirectoryEntry("LDAP://" & compDomain, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                    Else
                        'connect to this domain
                        DirEntry2 = New DirectoryEntry("LDAP://" & compDomain)
                    End If
                    'get the properties from the computer account

                    Dim strFilter As String = "(SAMAccountName=" & EscapeLdapFilterValue(SAMAccountName) & "$)"
                    Dim objUserSearcher As New DirectorySearcher(DirEntry2, strFilter)
                    'we only need the one attribute

                    objUserSearcher.PropertiesToLoad.Add(CompADAttribute)
                    'Only the first match
                    Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
                    'if there is no match then results will be empty
                    If Not IsNothing(objSearchResult) Then
                        'get the value in the attribute
                        strValues = objSearchResult.GetDirectoryEntry.Properties(CompADAttribute).Value

                        'path to the computer account
                        strAccountPath = objSearchResult.GetDirectoryEntry.Path

                        'split the value into the array
                        Dim arrValues As String() = strValues.Split("|")

                        'loop through and remove this one 
                        For intLoop = 0 To UBound(arrValues)
                            If arrValues(intLoop).ToUpper() <> strGuid.ToUpper() Then
                                strNewValues = strNewValues & arrValues(intLoop) & "|"
                            End If
                        Next

                        'get rid of extra delimitors
                        If strNewValues.Length > 5 Then strNewValues = strNewValues.Remove(strNewValues.Length - 1)
                        If strNewValues.Length = 0 Then strNewValues = Nothing

                        'dispose of search entry
                        objUserSearcher.Dispose()
                        'connect and make change
                        DirEntry = New DirectoryEntry(strAccountPath, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                        DirEntry.Properties(CompADAttribute).Value = strNewValues
                        DirEntry.CommitChanges()
                        DirEntry.Dispose()

                        'dispose of connection
                        DirEntry2.Dispose()
                        'we are good
                        Return True
                    Else
                        'no one there so dispose of search
                        objUserSearcher.Dispose()
                    End If
                End If
                Return False
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error Removing Computer Printers")
                Return False
            End Try
        End If

    End Function
    ''' <summary>
    ''' Checks if the current user is a member of a group
    ''' </summary>
    ''' <param name="GroupName"></param>
    ''' <returns></returns>
    Public Function IsInGroup(ByVal GroupName As String) As Boolean

        ' Any failure to resolve the identity or the group is treated as "not a member".
        Try

            Dim objIdentity As WindowsIdentity = WindowsIdentity.GetCurrent()
            Dim objPrincipal As New WindowsPrincipal(objIdentity)
            ' GroupName is checked against the current Windows token, which includes nested and
            ' domain groups.
            If objPrincipal.IsInRole(GroupName) Then
                objIdentity.Dispose()
                Return True
            Else
                objIdentity.Dispose()
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Return a single value from a x:(delimitor)|x:(delimitor)| set of kvp
    ''' </summary>
    ''' <param name="strSearch"></param>
    ''' <param name="strReturning"></param>
    ''' <returns></returns>
    Public Function GetValue(ByVal strSearch As String, ByVal strReturning As String) As String

        Dim arrValues As String()
        Dim strRecord As String
        Dim Start As Integer
        ' Returned unchanged when no record matches or the input fails to split.
        Dim Part As String = "Value Not Found"

        Try
            ' Records are split on GlobalVar.Delimiter, and each record has the form
            ' "Heading:value".
            arrValues = strSearch.Split(GlobalVar.Delimiter)

            ' The heading is matched with its colon so that "Description" looks for
            ' "Description:". Contains also matches the heading in the middle of a record.
            If Not strReturning.EndsWith(":") Then strReturning = strReturning & ":"

            'loop through each record 
            For Each strRecord In arrValues

                If strRecord.Contains(strReturning) Then
                    'find the first :
                    Start = InStr(1, strRecord, ":", CompareMethod.Text)
                    Part = strRecord.Substring(Start)
                    Exit For
                End If
            Next
            Return Part
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error GetValue")
            Return Part
        End Try
    End Function

    ''' <summary>
    ''' Replaces or adds one "Heading:value" record in the group's settings and commits the change
    ''' with the client account. Any record that does not hold one of the known headings is dropped
    ''' on rewrite.
    ''' </summary>
    Public Function WriteValue(ByVal ADSPATH As String, ByVal strHeading As String, ByVal strNewvalue As String) As Boolean

        Dim arrValues As String()
        Dim strRecord As String
        Dim Start As Integer

        Dim part As String = "Value Not Found"
        Dim strValues As String = ""

        Dim strReturn As String = ""
        WriteValue = False

        Try
            Dim deGroup As DirectoryEntry = New DirectoryEntry(ADSPATH, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
            'get the current value fromm ad
            strValues = deGroup.Properties(GlobalVar.GroupProperty).Value & ""

            'split the kvp set into an array
            arrValues = strValues.Split(GlobalVar.Delimiter)

            ' The colon is added so that headings are matched the same way as in GetValue.
            If Not strHeading.EndsWith(":") Then strHeading = strHeading & ":"

            'loop through each singl kvp
            For Each strRecord In arrValues
                'if we match the heading then replace the value
                If strRecord.Contains(strHeading) Then
                    Start = InStr(1, strRecord, ":", CompareMethod.Text)
                    part = strRecord.Substring(0, Start) & strNewvalue
                    part = part.Trim & GlobalVar.Delimiter
                    strReturn = strReturn & part
                    WriteValue = True
                ElseIf strRecord.Contains(":") Then
                    If strRecord.Contains(GlobalVar.Description & ":") Or strRecord.Contains(GlobalVar.PrintShare & ":") Or
                        strRecord.Contains(GlobalVar.PrintServer & ":") Or strRecord.Contains(GlobalVar.strDefaultPrinter & ":") Or
                        strRecord.Contains(GlobalVar.AutoConnect & ":") Or strRecord.Contains(GlobalVar.DisabledPrinter & ":") Then
                        strReturn = strReturn & strRecord.Trim
                        strReturn = strReturn & GlobalVar.Delimiter
                    End If
                End If
            Next
            ' WriteValue doubles as the "heading found" flag. The function still returns True
            ' after any successful commit, whether the heading was replaced or appended.
            If Not WriteValue Then
                'doesnt exist so add it
                strReturn = strReturn & strHeading & strNewvalue & GlobalVar.Delimiter
            End If
            deGroup.Properties(GlobalVar.GroupProperty).Value = strReturn
            deGroup.CommitChanges()
            deGroup.Dispose()

            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Saving Settings")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Converts bytes to an octet string for LDAP queries.
    ''' </summary>
    ''' <param name="values"></param>
    ''' <param name="isAddBackslash"></param>
    ''' <param name="isUpperCase"></param>
    ''' <returns></returns>
    Public Function ConvertToOctetString(ByVal values As Byte(),
                                 ByVal isAddBackslash As Boolean,
                                 ByVal isUpperCase As Boolean) As String
        Try
            Dim pre As String
            Dim format As String

            If isAddBackslash Then
                pre = "\"
            Else
                pre = String.Empty
            End If

            If isUpperCase Then
                format = "X2"
            Else
                format = "x2"
            End If

            ' Capacity is exact. Each byte takes two hex digits plus the prefix, for example 16
            ' bytes with "\" gives 48 characters.
            Dim builder As Text.StringBuilder = New Text.StringBuilder(values.Length * (2 + pre.Length))
            For i As Integer = 0 To values.Length - 1
                builder.Append(pre)
                builder.Append(values(i).ToString(format))
            Next
            Return builder.ToString()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Converting GUID-String")
            Return "
        weltes"
        End Try
    End Function

    ''' <summary>
    ''' Writes to the Application log under the "Printer Connection Manager" source. Creating an
    ''' unregistered source needs admin rights, so the call can fail for normal users, and it then
    ''' returns False instead of throwing.
    ''' </summary>
    Public Function WriteToEventLog(ByVal Entry As String,
      ByVal EvntType As EventLogEntryType) As Boolean

        Dim objEventLog As System.Diagnostics.EventLog = New System.Diagnostics.EventLog
        Try
            objEventLog.Source = "Printer Connection Manager"
            objEventLog.WriteEntry(Entry, EvntType)
            WriteToEventLog = True
        Catch ex As Exception
            WriteToEventLog = False
        End Try

    End Function

    ''' <summary>
    ''' Checks Key against a code derived from the logon domain name, then checks that the expiry
    ''' date and computer count encoded in the key are consistent. Returns "Valid Key", "Invalid
    ''' Key", or "" if an exception occurs.
    ''' </summary>
    Public Function CheckLicense(ByVal Key As String, ByVal NumComputers As String) As String
        Dim LicTemp As Long
        Dim LicKey As String
        Dim LicNo2 As Long
        Dim LicCmpy As String
        Dim I As Integer
        Dim Temp As String
        Dim TempNo As Long
        Dim LicNo As String
        Dim LNo As Integer
        Dim LNo2 As Long
        Dim LCode As String = ""
        Dim LicExpiry As String = ""
        Dim NumChar As Integer
        Dim DBCutOffD As Integer
        Dim DBCutOffM As Integer
        Dim DBCutOffY As Integer

        Dim List As String = "MKIY4VA9QP"

        Dim StrArray As String
        Dim strExpire As String = ""
        Dim StrReturn As String = ""
        Dim dbCurrentVersion As String

        dbCurrentVersion = "20/06/2015"
        Try
            StrArray = ""
            NumChar = 1

            'build the license code from the domain name 
            LicCmpy = Environment.UserDomainName
            Dim FirstDigit As Integer = 3

            ' Odd positions add the character code plus 7 (3*2+1), and even positions add the code
            ' plus 14 (3*3+5). For example, a one-letter domain leaves LicNo2 at 0.
            For I = 1 To LicCmpy.Length Step 2
                'get acsii value of the first character in the string
                LicTemp = LicTemp + (Asc(Mid(LicCmpy, I, 1)) + (FirstDigit * 2) + 1)
            Next

            For I = 2 To LicCmpy.Length Step 2
                LicNo2 = LicNo2 + (Asc(Mid(LicCmpy, I, 1)) + (FirstDigit * 3) + 5)
            Next

            'multiply the values together 
            LicTemp = ((LicTemp * LicNo2) - FirstDigit) * (LicTemp + LicNo2) * 329251
            Temp = LicTemp + FirstDigit

            'build the license code from the license key
            For I = 1 To Temp.ToString.Length
                LicNo2 = Val(Mid(Temp, I, 1))
                If LicNo2 = 0 Then LicNo2 = 10
                StrArray = StrArray & Mid(List, LicNo2, 1)
            Next I
            'Check if this is a valid key 
            If InStr(1, Key, StrArray, vbTextCompare) > 0 Then
                'If we get here then the key is valid 
                'Now extract the expiry date and number of computers
                'Extract everything after the License code
                Temp = Mid(Key, StrArray.Length + 1, Key.Length - StrArray.Length)

                'Get the number of computers 
                LicNo = InStr(List, Right(Temp, 1), vbBinaryCompare)

                'Get the expiry date
                LicExpiry = Left(Temp, Temp.Length - LicNo)

                'now work out the License key
                LicKey = Left(LicExpiry, LicExpiry.Length - 1)

                'Get the expiry date 
                LicCmpy = Right(Temp, Temp.Length - 1 - LicKey.Length)

                'now convert license key to value
                For I = 1 To Len(LicCmpy) - 1
                    LNo2 = InStr(1, List, Mid(LicCmpy, I, 1), vbTextCompare)
                    ' The tenth character of List stands for the digit 0, mirroring the encoding
                    ' above.
                    If LNo2 = 10 Then LNo2 = 0
                    TempNo = TempNo & LNo2
                Next I
                TempNo = Val(TempNo)

                'work out what part of the expiry any reduction represents
                For I = 1 To Len(LicExpiry)
                    LNo2 = InStr(1, List, Mid(LicExpiry, I, 1), vbTextCompare)
                    If LNo2 = 10 Then LNo2 = 0
                    LCode = LCode & LNo2
                    ' The decoded expiry digits are read as DDMMYYYY. The first two are the day,
                    ' the third and fourth the month, and the last four the year.
                    If I = 2 Then DBCutOffD = Val(LCode)
                    If I = 4 Then DBCutOffM = Val(Right(LCode, 2))

                Next I

                DBCutOffY = Val(Right(LCode, 4))
                ' The check number must equal day + month + year + computer count. For example,
                ' 15/06/2030 with 10 computers gives 15+6+2030+10 = 2061. A non-numeric
                ' NumComputers throws into the Catch.
                LNo = DBCutOffD + DBCutOffM + DBCutOffY + Convert.ToInt32(NumComputers)
                'check if license No is OK
                If LNo = TempNo Then
                    'If we get here the license is good
                    strExpire = Left(LCode, 2) & "/" & Mid(LCode, 3, 2) & "/" & Right(LCode, 4)
                    FrmMain.txtResult.Text = Format(strExpire, "Short date")
                    StrReturn = "Valid Key"
                Else
                    FrmMain.txtResult.Text = "Invalid Key"
                    StrReturn = "Invalid Key"
                End If
            Else
                StrReturn = "Invalid Key"
            End If

            If strExpire <> "" Then
                Dim dtCurrentVersion As Date = Date.ParseExact(dbCurrentVersion, "dd/MM/yyyy", Nothing)
                Dim dtLicense As Date = Date.ParseExact(strExpire, "dd/MM/yyyy", Nothing)
                ' If the licence expires on or before the build cut-off date, End stops the whole
                ' process at once, without closing forms or running Finally blocks.
                If dtLicense <= dtCurrentVersion Then
                    MessageBox.Show("The current license does not allow for this version to run." & vbCrLf &
                                    "Contact sales@licensing.example to purchase new License" & vbCrLf &
                                    "Or install an older version that is covered by the current license.",
                                    "License to old for this version", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End
                End If

            End If

            LicTemp = 0
            LicNo2 = 0
            Temp = ""
            CheckLicense = StrReturn
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Checking Lince Key")
            Return StrReturn
        End Try
    End Function

    ''' <summary>
    ''' Marks strGuid as the default in the printer list of the logged-on user or of the local
    ''' computer.
    ''' </summary>
    Public Function SetDefault(ByVal strGuid As String, ByVal User As Boolean) As Boolean
        Dim DirEntry2 As DirectoryEntry
        Dim DirEntry As DirectoryEntry
        Dim intLoop As Integer
        Dim strAccountPath As String

        Dim strValues As String = ""
        Dim strNewValues As String = ""
        Dim strFilter As String = ""
        If User Then
            Try
                Dim userADAttribute As String
                Dim userDomain As String
                'get the user printers attribute
                userADAttribute = GlobalVar.PGProperties.UserADAttribute
                'get the users domain
                userDomain = GetUserDomain(Environment.UserName)
                'Make sure there was an attribute and domain returned
                If userADAttribute <> "" And userDomain.Length > 0 Then
                    'connect to this domain
                    DirEntry2 = New DirectoryEntry("LDAP://" & userDomain)
                    strFilter = "(SAMAccountName=" & Environment.UserName & ")"
                    'get the properties from the user account
                    Dim objUserSearcher As New DirectorySearcher(DirEntry2, strFilter)
                    'we only need the one attribute

                    objUserSearcher.PropertiesToLoad.Add(userADAttribute)
                    'Only the first match
                    Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
                    ' If no account matches, FindOne returns Nothing, and this line throws into
                    ' the Catch instead of reaching the IsNothing check.
                    strValues = objSearchResult.GetDirectoryEntry.Properties(userADAttribute).Value

                    'if there is no user match then results will be empty
                    If Not IsNothing(strValues) Then

                        'path to the user account
                        strAccountPath = objSearchResult.GetDirectoryEntry.Path

                        'split the value into the array
                        Dim arrValues As String() = strValues.Split("|")

                        'loop through and mark this one as the default
                        For intLoop = 0 To UBound(arrValues)
                            ' The match is exact and case-sensitive. Every other entry is
                            ' lowercased, so the previous uppercase default loses its mark and
                            ' only this GUID stays uppercase.
                            If arrValues(intLoop) <> strGuid Then
                                strNewValues = strNewValues & arrValues(intLoop).ToLower() & "|"
                            Else
                                strNewValues = strNewValues & strGuid.ToUpper() & "|"
                            End If
                        Next

                        'get rid of extra delimitors
                        If strNewValues.Length > 2 Then strNewValues = strNewValues.Remove(strNewValues.Length - 1)
                        If strNewValues.Length = 0 Then strNewValues = Nothing

                        'dispose of search entry
                        objUserSearcher.Dispose()

                        'connect and make change
                        DirEntry = New DirectoryEntry(strAccountPath, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                        DirEntry.Properties(userADAttribute).Value = strNewValues
                        DirEntry.CommitChanges()
                        DirEntry.Dispose()

                        'And we are good
                        SetDefault = True
                        ' Returning here skips the computer branch below.
                        Exit Function
                    End If
                Else
                    Return False
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error Setting default Printer for user Printers")
                Return False
            End Try
        End If

        'get computer Printers
        If Not User Then
            Try
                strNewValues = ""
                Dim CompADAttribute As String
                Dim compDomain As String

                'get the comptuer attribute
                CompADAttribute = GlobalVar.PGProperties.ComputerADAttribute
                'get the computer domain
                compDomain = GetComputerDomain()

                'Make sure there was an attribute and domain returned
                If CompADAttribute <> "" And compDomain.Length > 0 Then
                    'connect to this domain
                    DirEntry2 = New DirectoryEntry("LDAP://" & compDomain)
                    'get just the computer name
                    strFilter = "(SAMAccountName=" & Environment.MachineName & "$)"

                    'get the properties from the computer account
                    Dim objUserSearcher As New DirectorySearcher(DirEntry2, strFilter)
                    'we only need the one attribute

                    objUserSearcher.PropertiesToLoad.Add(CompADAttribute)
                    'Only the first match
                    Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
                    strValues = objSearchResult.GetDirectoryEntry.Properties(CompADAttribute).Value
                    'if there is no match then results will be empty
                    If Not IsNothing(strValues) Then

                        'path to the computer account
                        strAccountPath = objSearchResult.GetDirectoryEntry.Path

                        'split the value into the array
                        Dim arrValues As String() = strValues.Split("|")

                        'loop through and mark this one as the default
                        For intLoop = 0 To UBound(arrValues)
                            ' Same rule as for users: uppercase marks the one default and all
                            ' others are forced to lowercase. strGuid must be passed in the case
                            ' it is stored in, or nothing gets marked.
                            If arrValues(intLoop) <> strGuid Then
                                strNewValues = strNewValues & arrValues(intLoop).ToLower() & "|"
                            Else
                                strNewValues = strNewValues & strGuid.ToUpper() & "|"
                            End If
                        Next

                        'get rid of extra delimitors
                        If strNewValues.Length > 5 Then strNewValues = strNewValues.Remove(strNewValues.Length - 1)
                        If strNewValues.Length = 0 Then strNewValues = Nothing

                        objUserSearcher.Dispose()

                        'connect and make change

                        DirEntry = New DirectoryEntry(strAccountPath, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                        DirEntry.Properties(CompADAttribute).Value = strNewValues
                        DirEntry.CommitChanges()
                        DirEntry.Dispose()

                        SetDefault = True
                        Exit Function
                    End If
                End If


                SetDefault = False
            Catch ex As Exception
                MessageBox.Show(ex.Message, "Error Setting Default printer for Computer")
                Return False
            End Try
        Else
            SetDefault = False
        End If

    End Function

    ''' <summary>
    '''Get a list of attributes in the AD Schema in order to preopulate combo list.
    ''' </summary>
    Public Sub GetADSchema()
        Try
            Dim Schema As ActiveDirectorySchema = ActiveDirectorySchema.GetCurrentSchema()
            Dim oClass1 As ActiveDirectorySchemaClass = Schema.FindClass("user")
            Dim oProp As ActiveDirectorySchemaProperty
            ' read list of allowed objectclasses of the AD model 
            For Each oProp In oClass1.OptionalProperties
                ' Only single-valued string attributes are offered, because the printer list and
                ' location are stored as one string.
                If oProp.Syntax = ActiveDirectorySyntax.DirectoryString And oProp.IsSingleValued Then

                    Defs.ADAttributeList.Add(oProp.Name)

                End If
            Next
            oProp = Nothing
            oClass1 = Schema.FindClass("computer")
            For Each oProp In oClass1.OptionalProperties
                If oProp.Syntax = ActiveDirectorySyntax.DirectoryString And oProp.IsSingleValued Then

                    Defs.ADComputerAttributeList.Add(oProp.Name)

                End If
            Next
            oClass1.Dispose()
            Schema.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    '''Getting a valie of where this Computers kvp are stored for a single computer.
    ''' </summary>
    ''' <param name="Computer"></param>
    Public Sub GetPCLocation(ByVal Computer As String)
        Dim objItem As ListViewItem
        Dim strLocation As String = Nothing
        Dim strvalues As String = ""
        Dim FoundValue As Boolean = False
        Try


            Dim ComputerAttrib As String = GlobalVar.PGProperties.ComputerADAttribute
            Dim ComputerLoc As String = GlobalVar.PGProperties.ComputerLocationAttribute
            Dim strComputerDomain As String = GetComputerDomain()
            'Make sure there was an attribute and domain returned
            If ComputerAttrib <> "" And strComputerDomain.Length > 0 Then
                'connect to this domain
                Dim DirEntry As New DirectoryEntry("LDAP://" & strComputerDomain)
                'get just the computer name
                Dim strAccountFilter As String = "(SAMAccountName=" & EscapeLdapFilterValue(Computer) & "$)"

                'get the properties from the computer account
                Dim objUserSearcher As New DirectorySearcher(DirEntry, strAccountFilter)
                'we only need the two attributes

                If Not ComputerLoc.Length = 0 Then objUserSearcher.PropertiesToLoad.Add(ComputerLoc)
                objUserSearcher.PropertiesToLoad.Add(ComputerAttrib)
                'Only the first match
                Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
                'if there is no match then results will be empty
                If Not IsNothing(objSearchResult) Then
                    'get the value in the attribute
                    strvalues = objSearchResult.GetDirectoryEntry.Properties(ComputerAttrib).Value
                    If Not ComputerLoc.Length = 0 Then strLocation = objSearchResult.GetDirectoryEntry.Properties(ComputerLoc).Value
                    objUserSearcher.Dispose()
                    DirEntry.Dispose()

                    If Not IsNothing(strvalues) Then
                        'split the kvp's up
                        Dim arrValues As String() = Split(strvalues, "|")

                        'loop through the array pulling out the keys 
                        For Each Curritem As String In arrValues
                            Dim ThisGUID As Guid = New Guid(Curritem)
                            Dim b As Byte() = ThisGUID.ToByteArray
                            'check if this is a default Printer
                            If InStr(Curritem, UCase(Curritem), CompareMethod.Binary) <> 0 Then
                                FoundValue = True
                            Else
                                FoundValue = False
                            End If
                            ' ToByteArray gives the byte order in which objectGUID is stored, so
                            ' the escaped form matches the binary attribute. Sixteen bytes become
                            ' 48 characters, for example "\A1\B2…".
                            Dim QueryString As String = "objectGUID=" &
                                    ConvertToOctetString(b, True, True)

                            'get the Group name for this GUID

                            DirEntry = New DirectoryEntry("LDAP://" & GlobalVar.RootNodeDomain)

                            Dim strFilter As String = "(&(objectClass=Group)(" & QueryString & "))"

                            objUserSearcher = New DirectorySearcher(DirEntry, strFilter)

                            objUserSearcher.PropertiesToLoad.Add(GlobalVar.GroupProperty)
                            'Only the first match
                            Dim objGroupSearchResult As SearchResult = objUserSearcher.FindOne()

                            If Not IsNothing(objGroupSearchResult) Then

                                Dim values As String = objGroupSearchResult.Properties(GlobalVar.GroupProperty)(0).ToString

                                Dim PrinterDescription As String = GetValue(values, "Description:")
                                Dim PrinterDisabled As String = GetValue(values, "Disabled:")

                                Dim item As String() = New String() {PrinterDescription, ThisGUID.ToString}

                                objItem = New ListViewItem(item)
                                ' The item key is the group's ADS path, which later calls use to
                                ' reach the group.
                                objItem.Name = objGroupSearchResult.Properties("adspath")(0)

                                If FoundValue Then
                                    ' The group's "Disabled" setting is compared
                                    ' case-insensitively against "TRUE". Any other value,
                                    ' including "Value Not Found", counts as enabled.
                                    If UCase(PrinterDisabled) = "TRUE" Then
                                        objItem.ImageKey = GlobalVar.strDisabledDefaultPrinter
                                    Else
                                        objItem.ImageKey = GlobalVar.strDefaultPrinter
                                    End If
                                Else
                                    If UCase(PrinterDisabled) = "TRUE" Then
                                        objItem.ImageKey = GlobalVar.strDisablePrinter
                                    Else
                                        objItem.ImageKey = GlobalVar.strPrinter
                                    End If
                                End If
                                FrmMain.HelpDPrinters.Items.Add(objItem)
                                item = Nothing
                                ThisGUID = Nothing

                                objGroupSearchResult = Nothing

                            End If
                            DirEntry.Dispose()
                            objUserSearcher.Dispose()
                        Next
                    End If


                Else
                    ' Exit Sub also skips the location lookup below, so the "not found" text stays
                    ' in the location box.
                    FrmMain.txtHDLocation.Text = "Computer Not Found."
                    Exit Sub
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error getting Computer printers")
        End Try
        Try
            ' The location attribute holds the GUID of an OU. It is resolved to that OU's ADS path
            ' before the readable path is built.
            If Not IsNothing(strLocation) Then

                Dim ComputerDomain As String = GetComputerDomain()
                ' A location value that is not a GUID throws here and is reported by the Catch.
                Dim g As Guid = New Guid(strLocation)
                Dim b As Byte() = g.ToByteArray
                Dim QueryString As String = "objectGUID=" &
                                ConvertToOctetString(b, True, True)
                Dim DirEntry2 = New DirectoryEntry("LDAP://" & ComputerDomain)
                Dim strFilter As String = "(&(objectClass=OrganizationalUnit)(" & QueryString & "))"
                Dim objUserSearcher As New DirectorySearcher(DirEntry2, strFilter)
                objUserSearcher.PropertiesToLoad.Add("name")
                Dim objLocationResult As SearchResult = objUserSearcher.FindOne()
                If Not IsNothing(objLocationResult) Then
                    strLocation = objLocationResult.GetDirectoryEntry.Path
                End If
                objUserSearcher.Dispose()
                DirEntry2.Dispose()
            Else
                If IsNothing(strLocation) Then strLocation = "Not Set"
                FrmMain.txtHDLocation.Text = strLocation
            End If

            ' "Not Set" is shown when no location is stored.
            If IsNothing(strLocation) = True Or strLocation = "Not Set" Then
                FrmMain.txtHDLocation.Text = "Not Set"
            Else
                'now go through it and get the full 
                Dim Location As String = GetLocationFullPath(strLocation)
                FrmMain.txtHDLocation.Text = Location
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)

        End Try
    End Sub
    ''' <summary>
    ''' Builds a "Parent/Child" path from the OU part of LocADSPath that lies below the OU named in
    ''' the tree's root node.
    ''' </summary>
    Public Function GetLocationFullPath(ByVal LocADSPath As String) As String

        Dim LocationBack As String
        Dim arrValues As String()


        Dim strPart As String

        Try

            If LocADSPath <> Nothing Then

                ' The root node's Name must hold an ADS path containing "OU=" before its first
                ' comma.
                Dim FirstNodeText As String = FrmMain.TreeView1.Nodes(0).Name
                Dim startstring As Integer = FirstNodeText.IndexOf("OU=")
                Dim LocationCommon As String = FirstNodeText.Substring(startstring, FirstNodeText.IndexOf(",") - startstring)

                startstring = LocADSPath.IndexOf(LocationCommon)

                LocationBack = LocADSPath.Substring(LocADSPath.IndexOf("OU="), startstring - LocADSPath.IndexOf("OU="))

                arrValues = LocationBack.Trim(",").Split(",")
                LocationBack = ""
                ' The ADS path lists OUs from leaf to root, so reversing gives a top-down path
                ' such as "Floor2/Room1".
                Array.Reverse(arrValues)
                'split the kvp's up
                For Each strPart In arrValues
                    ' Substring(3) strips the "OU=" prefix from each part.
                    LocationBack = LocationBack & strPart.Substring(3) & "/"
                Next
                Return LocationBack.Trim("/")
            Else
                Return ""
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Getting Full Location Path")
            Return "Error"

        End Try
    End Function

    ''' <summary>
    ''' getting a printer for a user Used for testing.
    ''' </summary>
    ''' <param name="strUser"></param>
    Public Sub GetUserHD(ByVal strUser As String)
        Dim FoundValue As Boolean
        Dim objItem As ListViewItem

        Dim strValues As String = ""
        FoundValue = False
        Dim sUserAttribute As String
        Dim strUserDomain As String
        Try
            ' The attribute name comes from the XML settings file and the password from
            ' GlobalVar.PasswordText, not from PGProperties as in the other methods.
            sUserAttribute = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "UserAttribute", "")
            'Make sure there was a domain returned

            strUserDomain = GetUserDomain(strUser)
            If sUserAttribute <> "" And strUserDomain.Length > 0 Then
                strUser = GetUserName(strUser)
                'connect to this domain
                Dim DirEntry = New DirectoryEntry("LDAP://" & strUserDomain, GlobalVar.PGProperties.ClientAccount, GlobalVar.PasswordText)
                Dim strAccountFilter As String = "(SAMAccountName=" & EscapeLdapFilterValue(strUser) & ")"

                'get the properties from the user account
                Dim objUserSearcher As New DirectorySearcher(DirEntry, strAccountFilter)
                'we only need the one attribute

                objUserSearcher.PropertiesToLoad.Add(sUserAttribute)
                'Only the first match
                Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
                'if there is no user match then results will be empty
                If Not IsNothing(objSearchResult) Then
                    'get the value in the attribute
                    strValues = objSearchResult.GetDirectoryEntry.Properties(sUserAttribute).Value

                    'dispose of service connection
                    objUserSearcher.Dispose()
                    DirEntry.Dispose()

                    If Not IsNothing(strValues) Then
                        'split the kvp's up
                        Dim arrValues As String() = Split(strValues, "|")

                        'loop through the array pulling out the keys 
                        For Each Curritem As String In arrValues
                            Dim ThisGUID As Guid = New Guid(Curritem)
                            Dim b As Byte() = ThisGUID.ToByteArray

                            'check if this is a default Printer
                            If InStr(Curritem, UCase(Curritem), CompareMethod.Binary) <> 0 Then
                                FoundValue = True
                            Else
                                FoundValue = False
                            End If
                            Dim QueryString As String = "objectGUID=" & ConvertToOctetString(b, True, True)

                            b = Nothing

                            'get the Group name for this GUID

                            DirEntry = New DirectoryEntry("LDAP://" & GlobalVar.RootNodeDomain, GlobalVar.PGProperties.ClientAccount, GlobalVar.PasswordText)

                            Dim strFilter As String = "(&(objectClass=Group)(" & QueryString & "))"


                            objUserSearcher = New DirectorySearcher(DirEntry, strFilter)

                            objUserSearcher.PropertiesToLoad.Add(GlobalVar.GroupProperty)
                            'Only the first match
                            Dim objGroupSearchResult As SearchResult = objUserSearcher.FindOne()

                            If Not IsNothing(objGroupSearchResult) Then

                                Dim values As String = objGroupSearchResult.Properties(GlobalVar.GroupProperty)(0).ToString
                                Dim PrinterDescription As String = GetValue(values, "Description:")
                                Dim item As String() = New String() {PrinterDescription, ThisGUID.ToString}
                                objItem = New ListViewItem(item)
                                objItem.Name = objGroupSearchResult.Properties("adspath")(0)
                                ' This list only distinguishes default from non-default. Disabled
                                ' printers get no separate icon here.
                                If FoundValue Then
                                    objItem.ImageKey = GlobalVar.strDefaultPrinter
                                Else
                                    objItem.ImageKey = GlobalVar.strPrinter
                                End If
                                FrmMain.HelpDPrinters.Items.Add(objItem)
                                item = Nothing
                                ThisGUID = Nothing
                            End If
                            DirEntry.Dispose()
                            objUserSearcher.Dispose()

                        Next
                    End If
                Else
                    FrmMain.txtHDLocation.Text = "User Not Found."
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error getting User printers")
        End Try
    End Sub
    ''' <summary>
    ''' Removing the Location GUID from the Computer
    ''' </summary>
    ''' <param name="strComputer"></param>
    ''' <param name="LocationOnly"></param>
    ''' <returns></returns>
    Public Function ClearPCAttribute(ByVal strComputer As String, Optional ByVal LocationOnly As Boolean = False) As Boolean
        ' Clears the location attribute, and unless LocationOnly is set also the printer
        ' attribute, on the named computer account.
        Dim objUserSearcher As DirectorySearcher
        ClearPCAttribute = False
        Try
            Dim ComputerAttrib As String = GlobalVar.PGProperties.ComputerADAttribute
            Dim Computerloc As String = GlobalVar.PGProperties.ComputerLocationAttribute
            Dim strComputerDomain As String = GetComputerDomain()
            'Make sure there was an attribute and domain returned
            If ComputerAttrib <> "" And strComputerDomain.Length > 0 Then
                'connect to this domain
                Dim DirEntry = New DirectoryEntry("LDAP://" & strComputerDomain, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                'get just the computer name
                Dim strAccountFilter As String = "(SAMAccountName=" & EscapeLdapFilterValue(strComputer) & "$)"

                'get the properties from the computer account
                objUserSearcher = New DirectorySearcher(DirEntry, strAccountFilter)
                'Only the first match
                Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
                'if there is no match then results will be empty
                If Not IsNothing(objSearchResult) Then
                    ' Clear followed by CommitChanges removes the attribute values from the
                    ' account.
                    Dim uEntry As DirectoryEntry = objSearchResult.GetDirectoryEntry
                    ' LocationOnly clears only the location attribute and leaves the printer list
                    ' in place.
                    If LocationOnly Then
                        ' An empty attribute name means the setting is not configured, so that
                        ' attribute is skipped.
                        If Computerloc.Length > 0 Then uEntry.Properties(Computerloc).Clear()
                    Else
                        If Computerloc.Length > 0 Then uEntry.Properties(Computerloc).Clear()
                        If ComputerAttrib.Length > 0 Then uEntry.Properties(ComputerAttrib).Clear()
                    End If

                    uEntry.CommitChanges()

                    uEntry.Dispose()
                    objUserSearcher.Dispose()
                    DirEntry.Dispose()
                    Return True
                Else
                    objUserSearcher.Dispose()
                    DirEntry.Dispose()
                    Return False
                End If
            End If
            Return False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Clearing Computer Attribute")
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Clearing User Attribute only
    ''' </summary>
    ''' <param name="strUser"></param>
    ''' <returns></returns>
    Public Function ClearUserAttribute(ByVal strUser As String) As Boolean

        Try
            ' The attribute name is read from the XML settings file here, not from PGProperties,
            ' so the two must agree.
            Dim UserAttrib As String = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Client", "UserAttribute", "")
            Dim UserDomain As String = GetUserDomain(strUser)
            strUser = GetUserName(strUser)

            'Make sure there was an attribute and domain returned
            If UserAttrib <> "" And UserDomain.Length > 0 Then

                'connect to this domain
                Dim DirEntry = New DirectoryEntry("LDAP://" & UserDomain, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                'get just the login name
                Dim strAccountFilter As String = "(SAMAccountName=" & EscapeLdapFilterValue(strUser) & ")"
                'Connect to the the users Domain
                Dim objUserSearcher2 As DirectorySearcher = New DirectorySearcher(DirEntry, strAccountFilter)

                objUserSearcher2.PropertiesToLoad.Add(UserAttrib)
                'Only the first match
                Dim objSearchResult As SearchResult = objUserSearcher2.FindOne()

                'if there is no user match then results will be empty
                If Not IsNothing(objSearchResult) Then
                    Dim uEntry As DirectoryEntry = objSearchResult.GetDirectoryEntry
                    ' Clears the whole printer list for the user. Nothing is kept.
                    uEntry.Properties(UserAttrib).Clear()
                    uEntry.CommitChanges()

                    uEntry.Dispose()

                Else
                    objUserSearcher2.Dispose()
                    DirEntry.Dispose()
                    Return False
                End If
                objUserSearcher2.Dispose()
                DirEntry.Dispose()
                Return True
            End If
            Return False

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Clearing User Attribute")
            Return False
        End Try

    End Function
    ''' <summary>
    ''' Checks if any computer or user has this printer, first in its domain then in all other domains.
    ''' </summary>
    ''' <param name="ADSPAth"></param>
    ''' <returns></returns>
    Public Function CheckForPrinterUsers(ByVal ADSPAth As String) As Boolean

        CheckForPrinterUsers = False
        Dim found As Boolean = False
        Dim Curritem As String = ""
        Dim sDomain As String
        Dim sComputerAttribute As String = GlobalVar.PGProperties.ComputerADAttribute
        Dim slist As Collections.Specialized.StringCollection = New Collections.Specialized.StringCollection()
        Dim sOtherDomains As String = XML.Read_XML_Value(GlobalVar.strXMLFile, "Settings/Admin", "UserAccountDomains", "")

        Try

            'get the gui of this printer
            Dim etyPath As DirectoryEntry = New DirectoryEntry(FrmMain.TreeView1.SelectedNode.Name)
            Curritem = etyPath.Guid.ToString
            etyPath.Dispose()

            ' The computer search always runs in the computer domain. User searches come after it
            ' and only run if no computer holds the printer.
            Dim DirEntry = New DirectoryEntry("LDAP://" & GetComputerDomain())
            ' This is a substring match of the printer group's GUID inside the pipe-separated
            ' attribute value, so a default (uppercase) entry must still match the lowercase
            ' Guid.ToString text.
            Dim QueryString As String = "(&(objectCategory=computer)(" & sComputerAttribute & "=*" & Curritem & "*))"

            Dim objUserSearcher As New DirectorySearcher(DirEntry, QueryString)
            Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
            'if there is no computer match then results will be empty
            If IsNothing(objSearchResult) Then
                'no computer is using this so check the users
                objUserSearcher.Dispose()
                DirEntry.Dispose()
            Else
                objUserSearcher.Dispose()
                DirEntry.Dispose()
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Checking for Printer usage")
            ' When an error occurs, the printer is reported as in use, so a failed check never
            ' marks it as free.
            Return True
        End Try

        'if just within our domain
        If sOtherDomains = "" Then
            found = CheckPrintersInDomains(GetUserDomain(), Curritem)
            If found Then
                Return True
            End If
        End If

        If sOtherDomains <> "" Then
            ' The setting is a comma-separated list of domain names, for example "DOM1,DOM2".
            slist.AddRange(Split(sOtherDomains, ",", , CompareMethod.Binary))
        End If

        For Each sDomain In slist
            'status bar here
            FrmMain.StatusLabel.Text = "Searching For Users with printer: " & FrmMain.TreeView1.SelectedNode.Text & " in " & sDomain & " Domain..."
            found = CheckPrintersInDomains(sDomain, Curritem)

            If found Then
                Return True
            End If
        Next
        Return False

    End Function
    ''' <summary>
    ''' note that this is could be the user domain so may not be the same if client has different setup.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetComputerDomain() As String
        Dim compDomain As String = GlobalVar.PGProperties.ComputerDomain
        'If comp domain is not set then use user domain
        If compDomain = "" Then compDomain = GlobalVar.PGProperties.UserDomain
        'if still not set then use the default domain
        If compDomain = "" Then compDomain = Environment.UserDomainName
        Return compDomain
    End Function
    ''' <summary>
    ''' Used for operations when a user is not logged on.
    ''' </summary>
    ''' <param name="User"></param>
    ''' <returns></returns>
    Public Function GetUserDomain(Optional ByVal User As String = "") As String
        Dim iPos As Integer = 0
        Dim sDomain As String = GlobalVar.PGProperties.UserDomain
        'if Domain not set then use the default domain
        If sDomain = "" Then sDomain = Environment.UserDomainName
        ' IndexOf throws on Nothing, so callers pass "" for "no user".
        iPos = User.IndexOf("\")
        'split the domain out from user name
        If Not iPos = -1 Then sDomain = User.Substring(0, iPos)
        Return sDomain
    End Function
    ''' <summary>
    ''' Used to ensure the correct user name is used actually opperations when a user is not logged on.
    ''' </summary>
    ''' <param name="strUser"></param>
    ''' <returns></returns>
    Public Function GetUserName(ByVal strUser As String) As String
        Dim iPos As Integer = 0
        Try
            iPos = strUser.IndexOf("\")
            If Not iPos = -1 Then strUser = strUser.Substring(iPos + 1, strUser.Length - iPos - 1)

            Return strUser.Trim
        Catch ex As Exception
            MessageBox.Show("Error getting user name" & vbNewLine & ex.Message)
            Return strUser
        End Try

    End Function
    ''' <summary>
    ''' Checks whether any computer is assigned the selected location.
    ''' </summary>
    ''' <param name="ADSPAth"></param>
    ''' <returns></returns>
    Public Function CheckForLocationPCs(ByVal ADSPAth As String) As Boolean
        Dim Curritem As String = ""

        Try

            'get the gui of this folder
            Dim etyPath As DirectoryEntry = New DirectoryEntry(FrmMain.TreeView1.SelectedNode.Name)
            Curritem = etyPath.Guid.ToString
            etyPath.Dispose()

            Dim DirEntry = New DirectoryEntry("LDAP://" & GetComputerDomain())
            Dim sComputerLocationAttribute As String = GlobalVar.PGProperties.ComputerLocationAttribute
            ' Substring match of the location OU's GUID within the computer's location attribute.
            Dim QueryString As String = "(&(objectCategory=computer)(" & sComputerLocationAttribute & "=*" & Curritem & "*))"

            Dim objUserSearcher As New DirectorySearcher(DirEntry, QueryString)
            Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
            'if there is no computer match then results will be empty
            If IsNothing(objSearchResult) Then
                objUserSearcher.Dispose()
                DirEntry.Dispose()
                ' Exit Function returns the default False, meaning no computer uses this location.
                Exit Function
            Else
                objUserSearcher.Dispose()
                DirEntry.Dispose()
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Checking for Location usage")
            ' A failed search reports the location as in use, so it is never deleted on an error.
            Return True
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Marks strGuid as default for the user or computer typed in the search box, depending on the
    ''' combo selection.
    ''' </summary>
    Public Function SetDefaultHD(ByVal strGuid As String) As Boolean

        Dim DirEntry As DirectoryEntry
        Dim DirEntry2 As DirectoryEntry
        Dim intLoop As Integer
        Dim Values As String = ""
        Dim strvalues As String = ""
        Dim strNewValues As String = ""
        Dim Found As Boolean = False
        Dim strAccountPath As String = ""
        ' Only the exact texts "User" and "Computer" do anything. Any other selection returns
        ' False.
        Select Case FrmMain.ComboBox1.Text
            Case "User"

                'get user Printers
                Try
                    Dim sUserAttribute As String
                    Dim sUserDomain As String
                    Dim strFilter As String
                    Dim strUserName As String
                    sUserAttribute = GlobalVar.PGProperties.UserADAttribute

                    sUserDomain = GetUserDomain(FrmMain.txtSearchName.Text)
                    strUserName = GetUserName(FrmMain.txtSearchName.Text)
                    'Make sure there was an attribute and domain returned
                    If sUserAttribute <> "" And sUserDomain.Length > 0 Then
                        'connect to this domain
                        DirEntry2 = New DirectoryEntry("LDAP://" & sUserDomain, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                        strFilter = "(SAMAccountName=" & EscapeLdapFilterValue(strUserName) & ")"
                        'get the properties from the user account
                        Dim objUserSearcher As New DirectorySearcher(DirEntry2, strFilter)
                        'we only need the one attribute
                        objUserSearcher.PropertiesToLoad.Add("")
                        objUserSearcher.PropertiesToLoad.Add(sUserAttribute)
                        'Only the first match
                        Dim objSearchResult As SearchResult = objUserSearcher.FindOne()


                        ' FindOne returns Nothing when no account matches. The dereference then
                        ' throws and lands in the Catch, which reports the error.
                        strvalues = objSearchResult.GetDirectoryEntry.Properties(sUserAttribute).Value

                        'if there is no user match then results will be empty
                        If Not IsNothing(strvalues) Then
                            'path to the user account
                            strAccountPath = objSearchResult.GetDirectoryEntry.Path

                            'split the value into the array
                            Dim arrValues As String() = strvalues.Split("|")

                            'loop through and mark this value as the default
                            For intLoop = 0 To UBound(arrValues)
                                ' Uppercase marks the default and every other entry is lowercased,
                                ' so at most one default remains after the write.
                                If arrValues(intLoop) <> strGuid Then
                                    strNewValues = strNewValues & arrValues(intLoop).ToLower() & "|"
                                Else
                                    'simple add our printer into the array same as set but add to value as default
                                    strNewValues = strNewValues & strGuid.ToUpper() & "|"
                                End If
                                Found = True
                            Next

                            'get rid of extra delimitors
                            If strNewValues.Length > 2 Then strNewValues = strNewValues.Remove(strNewValues.Length - 1)
                            If strNewValues.Length = 0 Then strNewValues = Nothing
                            objUserSearcher.Dispose()
                            'connect and make change
                            DirEntry = New DirectoryEntry(strAccountPath, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)

                            DirEntry.Properties(sUserAttribute).Value = strNewValues
                            DirEntry.CommitChanges()
                            DirEntry.Dispose()

                            objUserSearcher.Dispose()
                            'And we are good
                            SetDefaultHD = True
                            Exit Function
                        End If
                    Else
                        Return False
                    End If
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error Setting default Printer for user Printers")
                    Return False
                End Try

            Case "Computer"
                'get computer Printers

                Try
                    strNewValues = ""
                    Dim sComputerAttribute As String
                    Dim sComputerDomain As String
                    'get the computer attribute
                    sComputerAttribute = GlobalVar.PGProperties.ComputerADAttribute
                    'get the computer domain
                    sComputerDomain = GetComputerDomain()

                    'Make sure there was an attribute and domain returned
                    If sComputerAttribute <> "" And sComputerDomain.Length > 0 Then
                        'connect to this domain
                        DirEntry2 = New DirectoryEntry("LDAP://" & sComputerDomain, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                        'get just the computer name
                        Dim strFilter As String = "(SAMAccountName=" & EscapeLdapFilterValue(FrmMain.txtSearchName.Text) & "$)"

                        'get the properties from the computer account
                        Dim objUserSearcher As New DirectorySearcher(DirEntry2, strFilter)
                        'we only need the one attribute

                        objUserSearcher.PropertiesToLoad.Add(sComputerAttribute)
                        'Only the first match
                        Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
                        Values = objSearchResult.GetDirectoryEntry.Properties(sComputerAttribute).Value
                        'if there is no match then results will be empty
                        If Not IsNothing(Values) Then


                            strAccountPath = objSearchResult.GetDirectoryEntry.Path

                            'split the value into the array
                            Dim arrValues As String() = Values.Split("|")

                            'loop through and mark this value as the default
                            For intLoop = 0 To UBound(arrValues)
                                If arrValues(intLoop) <> strGuid Then
                                    strNewValues = strNewValues & arrValues(intLoop).ToLower() & "|"
                                Else
                                    strNewValues = strNewValues & strGuid.ToUpper() & "|"
                                End If
                            Next

                            'get rid of extra delimitors
                            If strNewValues.Length > 5 Then strNewValues = strNewValues.Remove(strNewValues.Length - 1)
                            If strNewValues.Length = 0 Then strNewValues = Nothing
                            objUserSearcher.Dispose()
                            'connect and make change
                            DirEntry = New DirectoryEntry(strAccountPath, GlobalVar.PGProperties.ClientAccount, GlobalVar.PGProperties.ClientPassword)
                            DirEntry.Properties(sComputerAttribute).Value = strNewValues
                            DirEntry.CommitChanges()
                            DirEntry.Dispose()
                            objUserSearcher.Dispose()
                            'And we are good

                            SetDefaultHD = True
                            Exit Function
                        End If
                        If Found Then
                            SetDefaultHD = True
                            Exit Function
                        End If
                    End If
                    Return False
                Catch ex As Exception
                    MessageBox.Show(ex.Message, "Error Setting Default printer for Computer")
                    Return False
                End Try
            Case Else
                Return False


        End Select


    End Function
    ''' <summary>
    ''' Used to check each domain for users holding this printer.
    ''' </summary>
    ''' <param name="sDomain"></param>
    ''' <param name="strvalue"></param>
    ''' <returns></returns>
    Private Function CheckPrintersInDomains(ByVal sDomain As String, ByVal strvalue As String) As Boolean

        'connect to this domain
        Try

            Dim DirEntry = New DirectoryEntry("LDAP://" & sDomain)
            Dim sUserAttribute As String = GlobalVar.PGProperties.UserADAttribute
            Dim QueryString As String = "(&(objectCategory=person)(objectClass=user)(" & sUserAttribute & "=*" & strvalue & "*))"

            Dim objUserSearcher As New DirectorySearcher(DirEntry, QueryString)
            Dim objSearchResult As SearchResult = objUserSearcher.FindOne()
            'if there is no user match then results will be empty
            If IsNothing(objSearchResult) Then
                'no user is using this so delete it
                objUserSearcher.Dispose()
                DirEntry.Dispose()
                ' Exit Function returns the default False.
                Exit Function
            Else
                objUserSearcher.Dispose()
                DirEntry.Dispose()
                Return True
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error Checking for Printer usage")
            ' A failed search reports the printer as in use, so it is never deleted on an error.
            Return True
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Decrypts a setting stored by RijndaelSimple. The pass phrase, salt, hash, iteration count,
    ''' IV and key size must match the values used when it was encrypted.
    ''' </summary>
    Public Function ReadEncypt(ByVal strCode As String) As String

        Dim strReturn As String

        Dim pPassPhrase As String = "PASSPHRASE_PLACEHOLDER"        ' can be any string

        Dim pSaltValue As String = "SALT_PLACEHOLDER"        ' can be any string

        Dim pHashAlgorithm As String = "SHA1"

        Dim pPasswordIterations As Integer = 2                  ' can be any number

        Dim pInitVector As String = "INIT_VECTOR_16CH" ' must be 16 bytes

        ' The key size is in bits.
        Dim pKeySize As Integer = 256                ' can be 192 or 128


        Try


            strReturn = encyption.RijndaelSimple.Decrypt(strCode, pPassPhrase, pSaltValue, pHashAlgorithm, pPasswordIterations, pInitVector, pKeySize)

            Return strReturn

        Catch

            ' Any failure, such as a wrong key or bad input, returns "", so callers cannot tell a
            ' failed decrypt from an empty value.
            Return ""

        End Try
    End Function

    ''' <summary>
    ''' Escapes the characters that are special in LDAP search filters, so a name cannot change the
    ''' filter's structure. For example, "a*(b)" becomes "a\2a\28b\29". Each character is looked at
    ''' once, so the order of the cases does not matter.
    ''' </summary>
    Private Function EscapeLdapFilterValue(ByVal value As String) As String
        ' Nothing is passed through unchanged, and the concatenation that follows then treats it
        ' as an empty name.
        If value Is Nothing Then Return value
        Dim builder As New Text.StringBuilder(value.Length)
        For Each c As Char In value
            Select Case c
                Case "\"c
                    builder.Append("\5c")
                Case "*"c
                    builder.Append("\2a")
                Case "("c
                    builder.Append("\28")
                Case ")"c
                    builder.Append("\29")
                Case ControlChars.NullChar
                    builder.Append("\00")
                Case Else
                    builder.Append(c)
            End Select
        Next
        Return builder.ToString()
    End Function
End Module
