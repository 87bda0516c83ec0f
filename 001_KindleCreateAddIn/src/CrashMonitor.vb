Imports Microsoft.Win32

Public Class CrashMonitor

    ''' <summary>
    ''' True only when this Word version's DisabledItems key holds a value naming the add-in.
    ''' </summary>
    Private Shared Function checkRegistryEntry(userSID As String, wordVersion As String) As Boolean
        Dim myWordResiliencyKeys As String()
        Dim DisabledAddins As RegistryKey
        Dim Users As RegistryKey
        Dim savedValue As Byte()
        Dim decodedValue As String
        Dim module_name As String
        Dim i As Integer

        ' Registry.Users is the local HKEY_USERS.
        Users = Microsoft.Win32.Registry.Users

        If IsNothing(Users) Then
            'There was an error accessing the Users portion of the registry
            Return False
        End If

        DisabledAddins = Users.OpenSubKey((userSID & "\Software\Microsoft\Office\" & wordVersion & "\Word\Resiliency\DisabledItems"), RegistryKeyPermissionCheck.ReadSubTree)

        If IsNothing(DisabledAddins) Then
            'The DisabledItems Reg Key doesn't exist, so KC must not be disabled.
            Return False
        End If

        myWordResiliencyKeys = DisabledAddins.GetValueNames

        If IsNothing(myWordResiliencyKeys) Then
            'No value names exist in the Disabled Items Registry Key
            DisabledAddins.Close()
            Return False
        Else
            'Loop through all the wordResiliencyKeys to find KC
            For Each module_name In myWordResiliencyKeys
                savedValue = CType(DisabledAddins.GetValue(module_name), Byte())
                decodedValue = ""
                ' Zero bytes are dropped and every other byte becomes one character, so bytes 6B
                ' 00 63 00 read as "kc".
                For i = 0 To savedValue.Count - 1
                    If savedValue(i) <> 0 Then
                        decodedValue = decodedValue + Convert.ToChar(savedValue(i))
                    End If
                Next
                ' Case-insensitive substring match, so the name may sit anywhere in the decoded
                ' text.
                If decodedValue.ToLower.Contains("kindlecreateaddin") Then
                    'If the Disabled Item Reg Key is kindleCreateAddIn, then KC is disabled
                    'no need to loop through the other keys
                    DisabledAddins.Close()
                    Return True
                End If
            Next
            DisabledAddins.Close()
            Return False
        End If
    End Function

    Public Shared Function isAppDisabled(userSID As String) As Boolean

        ' The empty branches fall through to Return True. Versions are checked in order 14.0,
        ' 15.0, 16.0, stopping at the first that reports the add-in disabled.
        If (checkRegistryEntry(userSID, "14.0")) Then
        ElseIf (checkRegistryEntry(userSID, "15.0")) Then
        ElseIf (Not checkRegistryEntry(userSID, "16.0")) Then
            Return False
        End If

        Return True
    End Function
End Class
