''' <summary>
''' Checks the Functions helpers on worked values. ConvertWords spells amounts in crore, lakh and
''' thousand groups, with "And" before the last group and paise after "Paise". A zero amount gives
''' an empty string, and 12.999 rounds up into Thirteen rupees. TrimAll drops every space and symbol
''' and upper-cases the rest. ValX reads a "Dr" or "Cr" amount as the same positive number.
''' IsCurrentSystem matches localhost and this host's name, ignoring case and a leading space.
''' Section and key names in INI files match without regard to case, so the "first" and "NAME"
''' writes land on the First entries.
''' </summary>
Public Class FunctionsTests
    Private ReadOnly fun As New VelbeRel.Functions

    <Fact>
    Public Sub ConvertWordsSpellsIndianGroupsWithPaise()
        Assert.Equal("One Lakh And Five Paise Fifty Only", fun.ConvertWords(100005.5))
        Assert.Equal("Twelve Crore Thirty Four Lakh Fifty Six Thousand Seven Hundred And Eighty Nine Only", fun.ConvertWords(123456789))
        Assert.Equal("Two Thousand And Ten Only", fun.ConvertWords(2010))
        Assert.Equal("", fun.ConvertWords(0))
        Assert.Equal("Paise Fifty Only", fun.ConvertWords(0.5))
        ' Paise that round up to a rupee carry into the rupees.
        Assert.Equal("Thirteen Only", fun.ConvertWords(12.999))
    End Sub

    <Fact>
    Public Sub TrimAllStripsSpacesAndSymbolsAndUpperCases()
        Assert.Equal("ABTRADERSCO", fun.TrimAll("A/B Traders & Co."))
        Assert.Equal("MRSHAHLTD", fun.TrimAll(" Mr. (Shah)-Ltd;" & vbTab))
    End Sub

    <Fact>
    Public Sub ValXReadsDrAndCrAmounts()
        Assert.Equal(1250.5, fun.ValX("1,250.50 Dr"))
        Assert.Equal(75.0, fun.ValX("75 Cr"))
        Assert.Equal(0.0, fun.ValX("Dr"))
    End Sub

    <Fact>
    Public Sub IsCurrentSystemKnowsThisMachine()
        Assert.True(fun.IsCurrentSystem("localhost"))
        Assert.True(fun.IsCurrentSystem(" " & Net.Dns.GetHostName().ToUpper()))
        Assert.False(fun.IsCurrentSystem("some-other-machine"))
    End Sub

    <Fact>
    Public Sub IniWriteAndReadAcrossSections()
        Dim path As String = IO.Path.GetTempFileName()
        fun.WriteINI("First", "Name", "Alpha", path)
        fun.WriteINI("Second", "Name", "Beta", path)
        fun.WriteINI("first", "Size", "10", path)
        fun.WriteINI("First", "NAME", "Gamma", path)
        Assert.Equal("Gamma", fun.ReadINI("First", "Name", path))
        Assert.Equal("Beta", fun.ReadINI("Second", "Name", path))
        Assert.Equal("10", fun.ReadINI("First", "Size", path))
        ' A blank value is stored as the default given to WriteINI, and reads back as ReadINI's.
        fun.WriteINI("Second", "Name", "  ", path)
        Assert.Equal("none", fun.ReadINI("Second", "Name", path, "none"))
        Assert.Equal("none", fun.ReadINI("Third", "Name", path, "none"))
    End Sub
End Class
