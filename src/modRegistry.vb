' Sets five binary flag values under the machine-wide UsbFlags registry key.
Option Strict On

Imports Microsoft.Win32

Module modRegistry

    ''' <summary>
    ''' Opens UsbFlags for writing and stores a one-byte binary 1 under five names differing only in
    ''' their last two characters. The result is never assigned, so it returns False on every path.
    ''' </summary>
    Public Function CreatRegKey_NoSNCheck() As Boolean

        ' edlUSB should be able to read multiply leopards connected to one computer
        '==========================================================================
        Dim baValues() As Byte
        Dim regKeyLM As RegistryKey

        regKeyLM = Registry.LocalMachine
        Dim regKeyCUS As RegistryKey = regKeyLM.OpenSubKey("SYSTEM\CurrentControlSet\Control\UsbFlags", True)
        '-----------Workaround for IgnoreHWSerNum0403E0A9-----------------
        On Error Resume Next
        ' Any later failing SetValue or Close is skipped silently, all of them if OpenSubKey
        ' returned Nothing; errors opening the key come earlier and reach the caller.
        baValues = New Byte(0) {}

        baValues(0) = CByte(1)
        regKeyCUS.SetValue("IgnoreHWSerNum0403E0A9", baValues, RegistryValueKind.Binary)
        baValues(0) = CByte(1)
        regKeyCUS.SetValue("IgnoreHWSerNum0403E0AA", baValues, RegistryValueKind.Binary)
        baValues(0) = CByte(1)
        regKeyCUS.SetValue("IgnoreHWSerNum0403E0AB", baValues, RegistryValueKind.Binary)
        baValues(0) = CByte(1)
        regKeyCUS.SetValue("IgnoreHWSerNum0403E0AC", baValues, RegistryValueKind.Binary)
        baValues(0) = CByte(1)
        regKeyCUS.SetValue("IgnoreHWSerNum0403E0AD", baValues, RegistryValueKind.Binary)
        regKeyCUS.Close()

    End Function

End Module
