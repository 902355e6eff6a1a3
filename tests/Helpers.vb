Imports Control

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary> Each test works on its own store, written here as Data.xml in a new working directory. </summary>
Public MustInherit Class StoreTest

    Protected Sub New()
        Environment.CurrentDirectory = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), "cvp" & Guid.NewGuid().ToString("N"))).FullName
        UseData("")
        User.LoginInfo.UserName = "demo"
    End Sub

    ''' <summary> Two customers (C01 in 0102, C02 in 01), a third one nobody may see, two vendors, two categories, items I01 and I02. </summary>
    Protected Const Base As String =
        "<CustomerVendor><A03_cDWCode>C01</A03_cDWCode><A06_cDWCCode>0102</A06_cDWCCode></CustomerVendor>" &
        "<CustomerVendor><A03_cDWCode>C02</A03_cDWCode><A06_cDWCCode>01</A06_cDWCCode></CustomerVendor>" &
        "<CustomerVendor><A03_cDWCode>C03</A03_cDWCode></CustomerVendor>" &
        "<CustomerVendor><A03_cDWCode>V01</A03_cDWCode><A02_bType>true</A02_bType></CustomerVendor>" &
        "<CustomerVendor><A03_cDWCode>V02</A03_cDWCode><A02_bType>true</A02_bType></CustomerVendor>" &
        "<GradeBase><A02_iType>2</A02_iType><A03_cCode>01</A03_cCode></GradeBase>" &
        "<GradeBase><A02_iType>2</A02_iType><A03_cCode>0102</A03_cCode></GradeBase>" &
        "<Inventory><A01_cInvCode>I01</A01_cInvCode><A03_cInvName>螺丝</A03_cInvName><A11_cComUnitName>个</A11_cComUnitName><A22_iCost>1.5</A22_iCost><A24_iPrice>3</A24_iPrice></Inventory>" &
        "<Inventory><A01_cInvCode>I02</A01_cInvCode><A03_cInvName>螺母</A03_cInvName><A22_iCost>0.5</A22_iCost><A24_iPrice>1</A24_iPrice></Inventory>" &
        "<DataPower><cUserName>demo</cUserName><cDWCode>C01</cDWCode></DataPower>" &
        "<DataPower><cUserName>demo</cUserName><cDWCode>C02</cDWCode></DataPower>" &
        "<DataPower><cUserName>demo</cUserName><cDWCode>V01</cDWCode></DataPower>" &
        "<DataPower><cUserName>demo</cUserName><cDWCode>V02</cDWCode></DataPower>"

    Protected Shared Sub UseData(ByVal rows As String)
        IO.File.WriteAllText("Data.xml", "<Data>" & rows & "</Data>")
    End Sub

    ''' <summary> A price row as the store writes it. </summary>
    Protected Shared Function PriceRow(ByVal owner As String, ByVal code As String, ByVal inv As String, ByVal value As Double) As String
        Return String.Format("<Price><{0}>{1}</{0}><A16_cInvCode>{2}</A16_cInvCode><A27_iPrice>{3}</A27_iPrice></Price>", owner, code, inv, value)
    End Function

    ''' <summary> The stored prices, as owner code/item=price, sorted. </summary>
    Protected Shared Function Prices() As String
        Return String.Join(" ", XDocument.Load("Data.xml").Root.Elements("Price").Select(
            Function(p) p.Elements().First().Value & "/" & p.Element("A16_cInvCode").Value & "=" & p.Element("A27_iPrice").Value).OrderBy(Function(s) s))
    End Function

End Class

''' <summary> Opens the forms as a host does, and works them as a user does. </summary>
Public MustInherit Class FormTest
    Inherits StoreTest
    Implements IDisposable

    Private ReadOnly opened As New List(Of Form)

    Protected Function Open(ByVal id As Integer) As Form
        Dim f As Form = CusVenPrice.Price.CreatePriceForm(id)
        opened.Add(f)
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Protected Shared Function Grid(ByVal f As Form, ByVal name As String) As MyDataGridView
        Return f.Controls(name)
    End Function

    ''' <summary> Calls control's protected On... method, as a user's click or key would. </summary>
    Protected Shared Sub Raise(ByVal control As System.Windows.Forms.Control, ByVal method As String, ByVal e As EventArgs)
        control.GetType().GetMethod(method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(control, {e})
        Application.DoEvents()
    End Sub

    ''' <summary> Clicks the toolbar button of that name (Mono's PerformClick raises no ItemClicked; a mouse click does). </summary>
    Protected Shared Sub Click(ByVal f As Form, ByVal name As String)
        Dim ts As MyToolStrip = f.Controls("TS")
        Raise(ts, "OnItemClicked", New ToolStripItemClickedEventArgs(ts.Items(name)))
    End Sub

    ''' <summary> Makes row's cell current, types text in it and ends the edit. </summary>
    Protected Shared Sub Type(ByVal dg As DataGridView, ByVal row As Integer, ByVal column As String, ByVal text As String)
        dg.CurrentCell = dg(column, row)
        Assert.True(dg.BeginEdit(True))
        dg.EditingControl.Text = text
        dg.EndEdit()
    End Sub

    Private ReadOnly answers As New Queue(Of Action(Of Form))
    ''' <summary> Caption of each modal window answered, in order. </summary>
    Protected ReadOnly Answered As New List(Of String)

    ''' <summary> Queues an answer: the next modal window that opens is handed to prepare, then its button
    ''' of that text is pressed. A window with no answer queued gets its first button pressed. </summary>
    Protected Sub Answer(ByVal button As String, Optional ByVal prepare As Action(Of Form) = Nothing)
        answers.Enqueue(Sub(modal)
                            If prepare IsNot Nothing Then prepare(modal)
                            modal.Controls.OfType(Of Button)().First(Function(c) c.Text = button).PerformClick()
                        End Sub)
    End Sub

    Private Sub OnIdle(ByVal sender As Object, ByVal e As EventArgs)
        Dim modal As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(x) x.Modal AndAlso x.Visible)
        If modal Is Nothing Then Return
        Answered.Add(modal.Text)
        If answers.Count > 0 Then answers.Dequeue()(modal) Else modal.Controls.OfType(Of Button)().First().PerformClick()
    End Sub

    Protected Sub New()
        AddHandler Application.Idle, AddressOf OnIdle
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        RemoveHandler Application.Idle, AddressOf OnIdle
        Assert.Empty(answers)
        For Each f As Form In opened
            f.Dispose()
        Next
    End Sub

End Class
