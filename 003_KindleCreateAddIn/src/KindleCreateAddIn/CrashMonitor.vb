' Reports whether the add-in appears in Word's Resiliency DisabledItems registry list for a given
' user. isAppDisabled checks three version keys, 14.0, 15.0 and 16.0, and returns True when any of
' them holds a match.
Imports System.Windows.Forms
Imports Microsoft.Win32

Namespace KindleCreateAddIn
Public Class CrashMonitor

  Private Shared Function checkRegistryEntry(ByVal userSID As String, ByVal wordVersion As String) As Boolean
        ' Reads through HKEY_USERS by SID, so it can look at another user's hive instead of the
        ' current user's.
        Dim baseKey As RegistryKey = Registry.Users

        If IsNothing(baseKey) Then
            Return False
        End If

        Dim disabledItems As RegistryKey = baseKey.OpenSubKey(userSID + "\Software\Microsoft\Office\" + wordVersion + "\Word\Resiliency\DisabledItems", RegistryKeyPermissionCheck.ReadSubTree)

        If IsNothing(disabledItems) Then
            Return False
        End If

        Dim valueNames As String() = disabledItems.GetValueNames()

        If IsNothing(valueNames) Then
            disabledItems.Close()
            Return False
        End If

        For Each valueName As String In valueNames
            Dim binaryValue As Byte()
            Dim decodedString As String
            Dim i As Integer

            ' CType assumes every value in this key is binary; a value of any other type throws
            ' here.
            binaryValue = CType(disabledItems.GetValue(valueName), Byte())
            decodedString = String.Empty

            ' Collect the non-zero bytes of the binary value into a string.
            For i = 0 To binaryValue.Count() - 1
                If binaryValue(i) <> 0 Then
                    decodedString = decodedString + Convert.ToChar(binaryValue(i))
                End If
            Next

            ' Lower-casing makes the match case-insensitive, and the key is closed on each return
            ' path.
            If decodedString.ToLower().Contains("kindlecreateaddin") Then
                disabledItems.Close()
                Return True
            End If
        Next

        disabledItems.Close()
        Return False
    End Function

    Public Shared Function isAppDisabled(ByVal userSID As String) As Boolean
        Dim appDisabled As Boolean = False
        ' AndAlso short-circuits, so checking stops at the first version that matches; a missing
        ' version key counts as not disabled.
        If Not checkRegistryEntry(userSID, "14.0") AndAlso Not checkRegistryEntry(userSID, "15.0") AndAlso Not checkRegistryEntry(userSID, "16.0") Then
            appDisabled = False
        Else
            appDisabled = True
        End If

        Return appDisabled
    End Function
End Class
End Namespace
