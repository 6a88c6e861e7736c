Imports BFPCStart
Imports TALMEBEX.Infrastructure.Control

''' <summary>One test a job of the program, driven as the start joins it.</summary>
Public Class JobTests
    <Fact>
    Public Sub OpenShowsNewestPregnancyAndItsFirstContactReadOnly()
        Dim window As MainWindow = Open()
        Dim panel = window.Panel
        Assert.Equal("Breastfeeding", Member(Of Label)(panel, "lblCategoryData").Text)
        Assert.Equal("03/12/1995", Member(Of Label)(panel, "lblDOBData").Text)
        Assert.Equal("11/20/2026", Member(Of WICDateTimePicker)(panel, "dtmContactDate").Value.ToString("MM/dd/yyyy"))
        Assert.Equal("Maria Lopez", Member(Of WICComboBox)(panel, "cboPeerCounselor").Text)
        Assert.Equal("Home Visit", Member(Of WICComboBox)(panel, "cboContactType").Text)
        Dim post = Member(Of WICCheckedListBox)(panel, "chklstPostPartum")
        Assert.Equal({"Latch and positioning", "Pumping and returning to work"}, post.CheckedItems.Cast(Of Object)().Select(Function(i) post.GetItemText(i)).ToArray())
        Assert.StartsWith("Baby latching well.", Member(Of TextBox)(panel, "txtNotes").Text)
        Assert.Equal("01/10/2027", Member(Of WICDateTimePicker)(panel, "dtmNextContactDate").Value.ToString("MM/dd/yyyy"))
        Assert.Null(Member(Of WICDateTimePicker)(panel, "dtmProgramExitDate").NullableValue)
        Assert.True(Member(Of WICComboBox)(panel, "cboPeerCounselor").ReadOnly)
        Assert.Equal("jsmith", Member(Of Label)(panel, "lblModifiedUser").Text)
        window.Close()
    End Sub
End Class
