Imports HostLink_COM
Imports Microsoft.Win32

''' <summary>HostLinkCOM as a COM container uses it, and the rules of its own.</summary>
Public Class ComTests
    Inherits UiTest

    Private Shared Function Placed() As HostLinkCOM
        Dim control As HostLinkCOM = CType(CreateObject("HostLink_COM.HostLinkCOM"), HostLinkCOM)
        Dim host As New Form With {.Size = New Drawing.Size(700, 450)}
        control.Dock = DockStyle.Fill
        host.Controls.Add(control)
        host.Show()
        Return control
    End Function

    <Fact>
    Public Sub HostedWrapperForwardsEventsAndWrites()
        Dim control As HostLinkCOM = Placed()
        Dim events As New List(Of String)
        ' The sender's type name shows that each event reaches the host with the wrapper itself as
        ' sender.
        AddHandler control.Connectedcom, Sub(sender, status) events.Add(sender.GetType().Name & " " & status)
        Dim values As New Dictionary(Of Integer, String)
        AddHandler control.ReadValuecom, Sub(sender, id, value) values(id) = value
        Using plc As New Plc("serial")
            LinkTests.FillMemory(plc)
            control.LoadSettings_ = LinkTests.Project(LinkTests.SerialNetwork(plc))
            control.Connect_ = True
            ' Twelve distinct ids must be read, and id 11 must hold 42 from the memory FillMemory
            ' sets.
            Assert.True(WaitFor(Function() values.Count = 12))
            Assert.Equal("42", values(11))
            ' 55 is hex 37, so after the write D 100 answers 0037, and the value is read back as
            ' 55.
            control.Value_(0) = "55"
            Assert.True(WaitFor(Function() values(0) = "55"))
            Assert.Equal("0037", plc.Send("get D 100"))
            control.Connect_ = False
        End Using
        ' Exactly two Connectedcom events arrive in order: True on connecting, False on
        ' disconnecting.
        Assert.Equal({"HostLinkCOM True", "HostLinkCOM False"}, events)
    End Sub

    <Fact>
    Public Sub SettersIgnoreNegativeValues()
        Dim control As HostLinkCOM = Placed()
        ' One network, one station whose address is 3 and repeat count 2, and one group of cycle
        ' 4, as the asserts below read back.
        control.LoadSettings_ = ProjectFile("A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'3,2", "C¶Group 1'Cycle 4",
                                            "Tag¶Station 1'3,2¶Group 1¶Cycle 4¶DM 100¶Tag_1¶Usigned int16¶0¶")
        Dim answers As Integer
        AddHandler control.SetErrcom, Sub(sender, id) answers += 1
        AddHandler control.ReadValuecom, Sub(sender, id, value) answers += 1
        ' Each setter below gets -1, and the asserts show that the network string, station
        ' address, repeat count and cycle all keep their loaded values.
        control.PcBaudrate_ = -1
        control.PcStopBit_ = -1
        control.PollTime_ = -1
        control.TimeOutTime_ = -1
        control.StationAdress_("Station 1") = -1
        control.FailRepeatedQueries_("Station 1") = -1
        control.GroupCycle_("Group 1") = -1
        ' A negative id is dropped silently too, so answers stays 0: neither SetErrcom nor
        ' ReadValuecom is raised.
        control.Value_(-1) = "1"
        Assert.Equal("Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", control.HostLink_1.NetworkInfo_)
        Assert.Equal({3S, 2S}, {control.StationAdress_("Station 1"), control.FailRepeatedQueries_("Station 1")})
        Assert.Equal(4, control.GroupCycle_("Group 1"))
        Assert.Equal(0, answers)
    End Sub

    <Fact>
    Public Sub NotAvailableTagNameSplitsOnCharacter20()
        Dim control As New HostLinkCOM()
        ' ChrW(20) separates the names, giving a two-element array in the inner control's field.
        control.NotAvailableTagName("Tag_5" & ChrW(20) & "Tag_6")
        Assert.Equal({"Tag_5", "Tag_6"}, CType(FieldOf(control.HostLink_1, "NotAvaTagName"), String()))
    End Sub

    <Fact>
    Public Sub ColoursCrossAsOleColours()
        Dim control As New HostLinkCOM()
        ' An OLE colour is laid out as 0x00BBGGRR, so &HFF is pure red, and Color.Blue comes back
        ' as &HFF0000.
        control.BackgroundColor = &HFF
        Assert.Equal(Drawing.Color.Red.ToArgb(), control.BackColor.ToArgb())
        control.ForeColor = Drawing.Color.Blue
        Assert.Equal(&HFF0000, control.ForegroundColor)
    End Sub

    <Fact>
    Public Sub RegistrationAddsAndRemovesItsEntries()
        ' The key is the class id, upper case and in braces, under CLSID; Register and Unregister
        ' are private shared methods taking the Type, so they are called by reflection.
        Dim key As String = "CLSID\{" & HostLinkCOM.ClassId.ToUpper() & "}"
        Dim register As Action(Of String) = Sub(name) GetType(HostLinkCOM).GetMethod(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).Invoke(Nothing, {GetType(HostLinkCOM)})
        register("Register")
        Using entry As RegistryKey = Registry.ClassesRoot.OpenSubKey(key)
            Assert.Equal({"control", "miscstatus", "typelib", "version"}, entry.GetSubKeyNames().Select(Function(n) n.ToLower()).OrderBy(Function(n) n))
            ' The default value of MiscStatus must be exactly the string Register writes.
            Assert.Equal("131457", entry.OpenSubKey("MiscStatus").GetValue(""))
        End Using
        ' After Unregister the CLSID key still opens, but with no subkeys left.
        register("Unregister")
        Using entry As RegistryKey = Registry.ClassesRoot.OpenSubKey(key)
            Assert.Empty(entry.GetSubKeyNames())
        End Using
    End Sub

    <Fact>
    Public Sub ChildFocusLossIsValidated()
        Dim control As HostLinkCOM = Placed()
        Dim outside As New TextBox()
        control.Parent.Controls.Add(outside)
        ' Focus is moved to a box outside the wrapper first, so the grid's lost focus is a real
        ' exit from the control.
        outside.Focus()
        Dim validated As Integer
        AddHandler control.Validated, Sub(sender, e) validated += 1
        ' Raising OnLostFocus on the inner grid must make the wrapper raise Validated exactly
        ' once.
        CallPrivate(control.HostLink_1.DataGridView1, "OnLostFocus", EventArgs.Empty)
        Assert.Equal(1, validated)
    End Sub

End Class
