Imports VelbeRel
Imports Root = VelbeRel.RegistryClass.RegistryPossibleRoots

Public Class RegistryTests
    <Fact>
    Public Sub RegistryClassCreatesSetsGetsAndDeletes()
        ' The test works in the current user's hive, expects the test key to be absent at the
        ' start and removes it at the end.
        Dim reg As New RegistryClass
        Const Key As String = "VelbeRelTests\Settings"
        Assert.False(reg.DoesKeyExist(Root.HKEY_CURRENT_USER, Key))
        Assert.True(reg.CreateKey(Root.HKEY_CURRENT_USER, Key))
        Assert.True(reg.DoesKeyExist(Root.HKEY_CURRENT_USER, Key))
        ' CreateValue and GetValue exchange the value as a string.
        Assert.True(reg.CreateValue(Root.HKEY_CURRENT_USER, Key, "City", "Pune"))
        Assert.Equal("Pune", reg.GetValue(Root.HKEY_CURRENT_USER, Key, "City"))
        Assert.True(reg.DeleteValue(Root.HKEY_CURRENT_USER, Key, "City"))
        ' A deleted value reads back as an empty string, the same as a missing one.
        Assert.Equal("", reg.GetValue(Root.HKEY_CURRENT_USER, Key, "City"))
        ' Reading a missing key gives an empty value and creates no key.
        Assert.Equal("", reg.GetValue(Root.HKEY_CURRENT_USER, "VelbeRelTests\Missing", "City"))
        Assert.False(reg.DoesKeyExist(Root.HKEY_CURRENT_USER, "VelbeRelTests\Missing"))
        ' Setting a value needs the key; a missing key gives False.
        Assert.False(reg.CreateValue(Root.HKEY_CURRENT_USER, "VelbeRelTests\Missing", "City", "Pune"))
        ' Passing True deletes the parent test key together with its Settings subkey, as the last
        ' check shows.
        Assert.True(reg.DeleteKey(Root.HKEY_CURRENT_USER, "VelbeRelTests", True))
        Assert.False(reg.DoesKeyExist(Root.HKEY_CURRENT_USER, Key))
    End Sub

    <Fact>
    Public Sub LicenceCheckShowsRegistrationAndStaysInDemo()
        Dim code As String = Nothing
        Dim result As Boolean = True
        ' The second argument handles the form that opens during the check. It reads the shown
        ' code, enters a key that is refused, then cancels, and the returned texts are the two
        ' message boxes.
        Dim texts = Dialogs.Run(Sub() result = New Register().CheckGenuineProduct(),
            Sub(form)
                code = Dialogs.Find(Of Label)(form, "lblRegCode").Text
                For i As Integer = 1 To 4
                    Dialogs.Find(Of TextBox)(form, "txtRegKey" & i).Text = "AAAAAA"
                Next
                Dialogs.Find(Of Button)(form, "cmdRegister").PerformClick()
                Dialogs.Find(Of Button)(form, "cmdCancel").PerformClick()
            End Sub)
        Assert.False(result)
        ' The code is four groups of five word characters joined by hyphens.
        Assert.Matches("^\w{5}-\w{5}-\w{5}-\w{5}$", code)
        Assert.Equal(New String() {"Wrong Activation Key?", "This program is working in Demo version...!!!"}, texts)
        ' Nothing was stored, so the next check asks again.
        Assert.Equal("", New Register().ReadKeyString("Keys"))
    End Sub
End Class
