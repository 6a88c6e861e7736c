Imports System.Drawing.Printing
Imports System.Reflection
Imports BFPCStart
Imports TALMEBEX.BFPCPeerCounseller
Imports TALMEBEX.Infrastructure.Interface.BusinessEntities

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Opens the program as its start does, on a copy of the data file, and reaches into its forms.</summary>
Public Module Harness
    Public Property DataPath As String

    ''' <summary>Opens the program on a copy of the data file, changed first by edit when given.</summary>
    Public Function Open(Optional ByVal familyId As Integer = 0, Optional ByVal participantNumber As Integer = 1, Optional ByVal edit As Action(Of XDocument) = Nothing) As MainWindow
        DataPath = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        Dim data As XDocument = XDocument.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "clinic-data.xml"))
        If edit IsNot Nothing Then edit(data)
        data.Save(DataPath)
        Dim window As New MainWindow(Program.CreateWorkItem(DataPath, familyId, participantNumber))
        window.Show()
        Application.DoEvents()
        Return window
    End Function

    ''' <summary>A field or property of any visibility, declared on the type or a base type.</summary>
    Public Function Member(Of T)(ByVal target As Object, ByVal name As String) As T
        Const flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.DeclaredOnly
        Dim type As Type = target.GetType()
        Do
            Dim prop As PropertyInfo = type.GetProperty(name, flags)
            If prop IsNot Nothing Then Return CType(prop.GetValue(target, Nothing), T)
            Dim field As FieldInfo = type.GetField(name, flags)
            If field IsNot Nothing Then Return CType(field.GetValue(target), T)
            type = type.BaseType
        Loop
    End Function

    ''' <summary>Presses the button with the text on a tool strip, or on a navigator's bar.</summary>
    Public Sub Press(ByVal bar As Control, ByVal text As String)
        Dim strip As ToolStrip = If(TypeOf bar Is ToolStrip, CType(bar, ToolStrip), bar.Controls.OfType(Of ToolStrip)().First())
        strip.Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text).PerformClick()
        Application.DoEvents()
    End Sub

    ''' <summary>Whether the button with the text on a navigator's bar can be pressed.</summary>
    Public Function CanPress(ByVal bar As Control, ByVal text As String) As Boolean
        Return bar.Controls.OfType(Of ToolStrip)().First().Items.Cast(Of ToolStripItem)().First(Function(i) i.Text = text).Enabled
    End Function

    ''' <summary>Answers the next message box with the given result once it shows.</summary>
    Public Sub AnswerNextMessageBox(ByVal answer As DialogResult)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim box As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name.Contains("MessageBox"))
                                   If box Is Nothing Then Return
                                   timer.Stop()
                                   box.DialogResult = answer
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>A date as the data file stores it.</summary>
    Public Function InFile(ByVal value As DateTimeOffset) As String
        Return value.ToString("yyyy-MM-ddTHH:mm:sszzz", Globalization.CultureInfo.InvariantCulture)
    End Function

    Public Function Stored() As XDocument
        Return XDocument.Load(DataPath)
    End Function

    ''' <summary>The stored contact with the ID.</summary>
    Public Function StoredContact(ByVal id As Guid) As XElement
        Return Stored().Descendants("cBFPCContact").FirstOrDefault(Function(c) CStr(c.@ID) = id.ToString())
    End Function

    ''' <summary>Enters a date in a picker as the user does.</summary>
    Public Sub Enter(ByVal picker As DateTimePicker, ByVal value As Date)
        picker.Value = value
        Application.DoEvents()
    End Sub

    ''' <summary>Picks a value in a combo box and leaves it, so its bindings write the value.</summary>
    Public Sub Choose(ByVal combo As ComboBox, ByVal value As Object)
        combo.SelectedValue = value
        For Each b As Binding In combo.DataBindings
            b.WriteValue()
        Next
        Application.DoEvents()
    End Sub

    ''' <summary>Types a text in a text box and leaves it.</summary>
    Public Sub Type(ByVal box As TextBox, ByVal text As String)
        box.Text = text
        box.DataBindings(0).WriteValue()
        Application.DoEvents()
    End Sub

    ''' <summary>Selects the item with the text in a checked list and checks or unchecks it.</summary>
    Public Sub Tick(ByVal list As CheckedListBox, ByVal text As String, ByVal value As Boolean)
        Dim index As Integer = Enumerable.Range(0, list.Items.Count).First(Function(i) list.GetItemText(list.Items(i)) = text)
        list.SelectedIndex = index
        list.SetItemChecked(index, value)
        Application.DoEvents()
    End Sub

    Public Function Checked(ByVal list As CheckedListBox) As String()
        Return list.CheckedItems.Cast(Of Object)().Select(Function(i) list.GetItemText(i)).ToArray()
    End Function

    Public Function Shown(ByVal list As ListControl) As String()
        Dim items As IList = If(TypeOf list Is ComboBox, CType(CType(list, ComboBox).Items, IList), CType(list, ListBox).Items)
        Return items.Cast(Of Object)().Select(Function(i) list.GetItemText(i)).ToArray()
    End Function

    Public Function Errors(ByVal window As MainWindow) As String()
        Return window.ErrorList.Items.Cast(Of String)().ToArray()
    End Function

    ''' <summary>Presses the panel's Summary button and returns the summary the program shows in its popup.</summary>
    Public Function OpenSummary(ByVal window As MainWindow) As BreastFeedingPeerCounselingSimmary
        Member(Of Button)(window.Panel, "btnSummary").PerformClick()
        Application.DoEvents()
        Return Application.OpenForms.Cast(Of Form)().SelectMany(Function(f) f.Controls.OfType(Of BreastFeedingPeerCounselingSimmary)()).Last()
    End Function

    ''' <summary>Texts of the labels the summary lays out for its infants, equipment and contacts.</summary>
    Public Function SummaryTexts(ByVal summary As BreastFeedingPeerCounselingSimmary) As String()
        Return Member(Of Panel)(summary, "pnlContact").Controls.OfType(Of Label)().Select(Function(l) l.Text).ToArray()
    End Function

    ''' <summary>Prints the full summary through a preview controller and gives the pages it built.</summary>
    Public Function PrintSummary(ByVal summary As BreastFeedingPeerCounselingSimmary, Optional ByVal preview As PreviewPrintController = Nothing) As List(Of PrintSystemHelper.PrintPage)
        Dim document = Member(Of PrintDocument)(summary, "_printDocument")
        document.PrintController = If(preview, New PreviewPrintController)
        document.Print()
        Return Member(Of PrintSystemHelper.PrintJob)(summary, "_printJob").Pages
    End Function
End Module

''' <summary>Base of the tests that open the program: closes every window it left open.</summary>
Public MustInherit Class ProgramTest : Implements IDisposable
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Close()
        Next
        Application.DoEvents()
        If DataPath IsNot Nothing Then IO.File.Delete(DataPath)
    End Sub
End Class
