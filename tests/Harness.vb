Imports System.Reflection
Imports BFPCStart

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Opens the program as its start does, on a copy of the data file, and reaches into its forms.</summary>
Public Module Harness
    Public Property DataPath As String

    Public Function Open(Optional ByVal familyId As Integer = 0, Optional ByVal participantNumber As Integer = 1) As MainWindow
        DataPath = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        IO.File.Copy(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "clinic-data.xml"), DataPath)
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

    Public Function Stored() As XDocument
        Return XDocument.Load(DataPath)
    End Function
End Module
