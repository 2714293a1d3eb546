' Shared helpers for a printer connection tool: locating a settings file next to the executable,
' turning bytes into hex text, reading a value from a delimited key:value string, checking a
' license key against the current domain, writing to the event log, detecting a running process,
' and testing this computer's group membership. Every function catches its own exceptions and
' returns a fallback value instead of throwing. ConvertToOctetString, GetValue and CheckLicense
' first log the failure through WriteToEventLog, which itself swallows any error.
Imports System.IO
Imports System.Reflection
Imports System.Printing
Imports System.Text
Imports System.DirectoryServices
Imports System.DirectoryServices.AccountManagement


Module Modules


    Public strPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.CodeBase)
    ''' <summary>
    ''' GetDirectoryName turns the CodeBase URI into a path still prefixed with "file:\", so
    ''' Substring(6) strips those six characters to leave a plain local directory.
    ''' </summary>
    Public strXMLFile As String = strPath.Substring(6, strPath.Length - 6) & "\Settings.xml"
    Public xmlString As String

    Public Function ConvertToOctetString(ByVal values As Byte(), ByVal isAddBackslash As Boolean, ByVal isUpperCase As Boolean) As String


        Try
            Dim byteSeparator As String
            Dim formatValue As String
            If isAddBackslash Then
                byteSeparator = "\"
            Else
                byteSeparator = String.Empty
            End If
            If isUpperCase Then
                formatValue = "X2"
            Else
                formatValue = "x2"
            End If

            ' The capacity is exact: each byte gives two hex digits plus one separator, so two
            ' bytes with a backslash need six characters.
            Dim stringBuilder As New StringBuilder(values.Length * (2 + byteSeparator.Length))
            For i As Integer = 0 To values.Length - 1
                ' The separator goes before every byte, including the first. For example, {&H0A,
                ' &HFF} with a backslash and uppercase gives "\0A\FF", the escaped byte form used
                ' in LDAP search filters. An empty array gives an empty string.
                stringBuilder.Append(byteSeparator)
                stringBuilder.Append(values(i).ToString(formatValue))
            Next i

            Return stringBuilder.ToString()
        Catch objException As Exception
            WriteToEventLog("Error Converting Octet to String" & vbCrLf & vbCrLf & objException.Message, EventLogEntryType.Error)
            Return False
        End Try


    End Function

    Public Function GetValue(ByVal strSearch As String, ByVal strReturning As String, ByVal Delimiter As String) As String

        Dim Value As String = "Value Not Found"

        Try
            Dim iRecordPos As Integer
            ' CChar keeps only the first character of Delimiter, so multi-character delimiters
            ' split on that character alone.
            Dim outarray() As String = strSearch.Split(CChar(Delimiter))
            If Not strReturning.EndsWith(":") Then strReturning += ":"
            For Each row In outarray
                ' Contains matches the key anywhere in a row, and the first matching row wins. A
                ' search for "Name:" therefore also hits a row such as "UserName:x".
                If row.Contains(strReturning) Then
                    iRecordPos = InStr(1, row, ":", CompareMethod.Text)
                    ' InStr is 1-based, so its result used as a 0-based Substring start skips past
                    ' the row's first colon. For example, "Port:9100" gives 5 and then "9100".
                    Value = row.Substring(iRecordPos)
                    Exit For
                End If
            Next
        Catch objException As Exception
            WriteToEventLog("Error Getting Value" & vbCrLf & vbCrLf & objException.Message, EventLogEntryType.Error)
            Return Value
        End Try

        Return Value

    End Function

    Public Function CheckLicense(ByVal Key As String, ByVal NumComputers As String) As Boolean

        Dim Fingerprint As Long
        Dim BitMix As Long
        Dim LicProx As Long
        Dim WorkStr As String
        Dim UserString As String = ""
        Dim SeedPos As String
        Dim LicBody As String = ""
        Dim DigitString As String = ""

        Dim LicPos As Long
        Dim LicSeed As String = "MKIY4VA9QP"
        Dim yyyyAbbrev As String
        Dim CompID As String
        Dim FirstPart As Integer
        Dim SecondPart As Integer
        Dim CompCount As Integer
        Dim CheckSum As Integer
        Dim k As Integer = 3

        Try


            Dim i As Integer

            Dim DomainName As String = System.Environment.UserDomainName.ToUpper
            ' Characters at odd and even positions of the uppercase domain name feed two separate
            ' sums. The key is therefore bound to the domain the user is logged on to.
            For i = 1 To DomainName.Length Step 2
                Fingerprint += Asc(Mid$(DomainName, i, 1)) + k * 2 + 1
            Next i
            For i = 2 To DomainName.Length Step 2
                BitMix += Asc(Mid$(DomainName, i, 1)) + k * 3 + 5
            Next i
            Fingerprint = ((Fingerprint * BitMix - k) * (Fingerprint + BitMix)) * 329251
            WorkStr = CStr(Fingerprint + k)
            For i = 1 To WorkStr.ToString.Length
                BitMix = Val(Mid$(WorkStr, i, 1))
                ' Mid is 1-based, so digit 0 is mapped to the tenth seed character. Each digit of
                ' the mixed number thus picks one seed character for UserString.
                If BitMix = 0 Then BitMix = 10
                UserString += Mid$(LicSeed, BitMix, 1)
            Next i
            ' Compare mode 1 is text, so the match ignores case. The next line then drops as many
            ' leading characters as UserString has.
            If InStr(1, Key, UserString, 1) <> 0 Then
                WorkStr = Mid$(Key, UserString.Length + 1, Key.Length - UserString.Length)
                ' The position of the key's last character in the seed gives how many trailing
                ' characters to cut off to get LicBody.
                SeedPos = InStr(LicSeed, Right$(WorkStr, 1))
                LicBody = Left$(WorkStr, WorkStr.Length - SeedPos)
                yyyyAbbrev = Left$(LicBody, LicBody.Length - 1)
                CompID = Right$(WorkStr, WorkStr.Length - 1 - yyyyAbbrev.Length)
                For i = 1 To Len(CompID) - 1
                    LicProx = InStr(1, LicSeed, Mid$(CompID, i, 1), 1)
                    ' Decoding reverses the digit mapping: a character's seed position is its
                    ' digit, with position 10 read back as 0.
                    If LicProx = 10 Then LicProx = 0
                    LicPos &= LicProx
                Next i

                LicPos = Val(LicPos)
                For i = 1 To Len(LicBody)
                    LicProx = InStr(1, LicSeed, Mid$(LicBody, i, 1), 1)
                    If LicProx = 10 Then LicProx = 0
                    DigitString &= LicProx
                    If i = 2 Then FirstPart = Val(DigitString)
                    If i = 4 Then SecondPart = Val(Right$(DigitString, 2))
                Next i

                CompCount = Val(Right$(DigitString, 4))
                ' NumComputers must parse as an Int32, or the exception path returns False. The
                ' first two digits, digits three and four, and the last four digits of the decoded
                ' body are added to it and must equal the number encoded in CompID.
                CheckSum = FirstPart + SecondPart + CompCount + System.Convert.ToInt32(NumComputers)
                If CheckSum = LicPos Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If
        Catch objException As Exception
            WriteToEventLog("Error checking License" & vbCrLf & vbCrLf & objException.Message, EventLogEntryType.Error)
            Return False
        End Try


    End Function

    Public Function WriteToEventLog(ByVal Entry As String, ByVal EvntType As EventLogEntryType)

        Dim objEventLog As New EventLog()

        Try
            objEventLog.Source = "Printer Connection Manager"

            objEventLog.WriteEntry(Entry, EvntType)
            Return True

        Catch objException As Exception

            Return False
        Finally
            ' The EventLog is disposed on both the success and the failure path.
            objEventLog.Dispose()
        End Try
    End Function

    Public Function IsApplicationRunning(ByVal ApplicationName As String) As Boolean

        Try

            Dim applicationList() As System.Diagnostics.Process

            ' GetProcessesByName expects the name without its ".exe" extension.
            applicationList = System.Diagnostics.Process.GetProcessesByName(ApplicationName)

            If Not applicationList Is Nothing Then

                For Each singleApplication As Process In applicationList

                    If singleApplication.ProcessName = ApplicationName Then

                        Return True

                    End If

                Next

            End If

            Return False

        Catch objException As Exception

            Return False

        End Try

    End Function

    Public Function IsInGroup(ByVal GroupName As String) As Boolean

        Try


            Using DomainContext = New PrincipalContext(ContextType.Domain)
                Dim UserGroup = GroupPrincipal.FindByIdentity(DomainContext, GroupName)
                ' Membership is tested for the computer account, whose SAM name is the machine
                ' name plus "$", not for the logged-on user. If that account is not found, the
                ' call on the next line throws and False is returned.
                Dim ComputerAccount = ComputerPrincipal.FindByIdentity(DomainContext, IdentityType.SamAccountName, Environment.MachineName & "$")
                Return ComputerAccount.IsMemberOf(UserGroup)
            End Using
        Catch objException As Exception
            Return False
        End Try

    End Function
End Module
