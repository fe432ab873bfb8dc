''' <summary>The rules editing rests on: tag checks, value checks, names and row order.</summary>
Public Class RuleTests
    Inherits UiTest

    ' The tag table of one group, checked as a user's edit would be.
    Private Shared Function Checked(ByVal ParamArray rows()() As String) As DataGridView
        ' Builds a project with one station and one group and no tags, so the grid starts empty
        ' and the given rows are the only ones checked.
        Dim c As HostLink_ = Hosted()
        c.LoadSettings_ = ProjectFile("A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'0,2", "C¶Group 1'Cycle 1")
        ' The tree nests network, station and group, so this path selects Group 1 and loads its
        ' empty table into the grid.
        ClickNode(c, c.TreeView1.Nodes(0).Nodes(0).Nodes(0))
        For Each row As String() In rows
            c.DataGridView1.Rows.Add(row)
        Next
        ' One end-edit call on cell (0,0) is enough here, because the assertions expect error
        ' texts on every row, not just on the edited one.
        CallPrivate(c, "DataGridView1_CellEndEdit", c.DataGridView1, New DataGridViewCellEventArgs(0, 0))
        Return c.DataGridView1
    End Function

    <Fact>
    Public Sub AddressesAreCheckedAgainstEachAreaAndNormalised()
        ' Each good address sits at its area's upper limit and each bad one is one past it.
        ' Double-word areas end two below their word limit (LR 63 but LRD 61), and IO/IR share one
        ' range. Lower case is accepted, and "DM 3.7" comes back as "DM 3.07", with the bit padded
        ' to two digits.
        Dim good As String() = {"IO 6143", "ir6143.15", "LR 63", "HR 99", "AR 511", "DM 9999", "WR 511", "IOD 6142", "LRD 61", "HRD 97", "ARD 509", "DMD 9997", "WRD 510", "DM 3.7"}
        ' A double word takes no bit ("DMD 5.1"). A missing, extra, non-numeric or leading-space
        ' field, or an unknown area, is also refused.
        Dim bad As String() = {"IO 6144", "IR 1.16", "LR 64", "HR 100", "AR 512", "DM 10000", "WR 512", "IOD 6143", "LRD 62", "HRD 98", "ARD 510", "DMD 9998", "WRD 511", "DMD 5.1", "DM", "DM 1 2", "XR 1", "DM x", " DM 1"}
        Dim grid As DataGridView = Checked(good.Concat(bad).Select(Function(a) New String() {a}).ToArray())
        Assert.Equal({"IO 6143", "IR 6143.15", "LR 63", "HR 99", "AR 511", "DM 9999", "WR 511", "IOD 6142", "LRD 61", "HRD 97", "ARD 509", "DMD 9997", "WRD 510", "DM 3.07"},
                     Enumerable.Range(0, good.Length).Select(Function(r) grid.Rows(r).Cells(0).Value))
        Assert.All(Enumerable.Range(0, good.Length), Sub(r) Assert.Equal("", grid.Rows(r).Cells(0).ErrorText))
        Assert.All(Enumerable.Range(good.Length, bad.Length), Sub(r) Assert.Equal("Wrong Adress!", grid.Rows(r).Cells(0).ErrorText))
        ' generated types follow the address kind: bit, word, double word
        Assert.Equal({"Usigned int16", "Boolean", "Usigned int32"}, {grid.Rows(0).Cells(2).Value, grid.Rows(1).Cells(2).Value, grid.Rows(7).Cells(2).Value})
    End Sub

    <Fact>
    Public Sub NamesTypesAndValuesGetTheirErrorTexts()
        ' Expected per row: row 0 has an empty name, row 2 repeats Tag_1, row 3 has a leading
        ' space and row 4 has a slash. Row 1 has no type, and Boolean on a word, Bcd on a bit and
        ' Bcd on a double word are refused. Row 8 gives "x" as the write value for Time Of Day,
        ' and row 9 gives a current value of 12345, beyond Bcd's four digits.
        Dim grid As DataGridView = Checked({"DM 1", "", "Bcd"}, {"DM 2", "Tag_1", ""}, {"DM 3", "Tag_1", "Bcd"}, {"DM 4", " x", "Bcd"},
                                           {"DM 5", "a/b", "Bcd"}, {"DM 6", "Tag_6", "Boolean"}, {"DM 7.1", "Tag_7", "Bcd"},
                                           {"DMD 8", "Tag_8", "Bcd"}, {"DMD 10", "Tag_10", "Time Of Day", "", "x"}, {"DM 12", "Tag_12", "Bcd", "12345", "77"})
        Assert.Equal({"Illegal character!", "", "Same Tag name detection!", "Tag Name Empty!", "Illegal character!", "", "", "", "", ""},
                     Enumerable.Range(0, 10).Select(Function(r) grid.Rows(r).Cells(1).ErrorText))
        Assert.Equal({"", "Wrong value type!", "", "", "", "Wrong value type!", "Wrong value type!", "Wrong value type!", "", ""},
                     Enumerable.Range(0, 10).Select(Function(r) grid.Rows(r).Cells(2).ErrorText))
        Assert.Equal("Wrong Value!", grid.Rows(8).Cells(4).ErrorText)
        ' a value the type refuses is replaced by the type's zero, a good one kept
        Assert.Equal({"0", "0:0:0.0"}, {CStr(grid.Rows(9).Cells(3).Value), CStr(grid.Rows(8).Cells(3).Value)})
    End Sub

    <Fact>
    Public Sub ValueChecksFollowTheType()
        Dim c As New HostLink_()
        ' integer_kontrol is called here on a control that is neither hosted nor loaded, so this
        ' private routine runs first.
        CallPrivate(c, "Acılıs")
        Dim accepts = Function(type As String, text As String) CBool(c.integer_kontrol(type, text))
        ' Booleans are accepted as "1" or as "true"/"false" in all upper or all lower case only.
        Assert.Equal({True, True, True, False, False}, {"1", "TRUE", "false", "tRuE", "2"}.Select(Function(t) accepts("Boolean", t)))
        Assert.Equal({True, False, False}, {"65535", "65536", "-1"}.Select(Function(t) accepts("Usigned int16", t)))
        Assert.Equal({True, False}, {"-32768", "32768"}.Select(Function(t) accepts("Signed int16", t)))
        ' Bcd stops at four decimal digits (9999), and Long Bcd at eight (99999999).
        Assert.Equal({True, False}, {"9999", "10000"}.Select(Function(t) accepts("Bcd", t)))
        Assert.Equal({True, False}, {"4294967295", "4294967296"}.Select(Function(t) accepts("Usigned int32", t)))
        Assert.Equal({True, False}, {"-2147483648", "2147483648"}.Select(Function(t) accepts("Signed int32", t)))
        Assert.Equal({True, False}, {"99999999", "100000000"}.Select(Function(t) accepts("Long Bcd", t)))
        Assert.Equal({True, False, False}, {"-1.5", "1-", "abc"}.Select(Function(t) accepts("Floatpoint", t)))
        Assert.Equal({False, False, False}, {"1.5", "1e3", ""}.Select(Function(t) accepts("Usigned int16", t)))
        ' The earlier date is refused and the later one accepted.
        Assert.Equal({False, True}, {"1990-06-01", "1991-06-01"}.Select(Function(t) accepts("Date", t)))
        Assert.True(accepts("Time Of Day", "09:05:07"))
        ' A good time leaves its parsed form in Ret_Sayi, with fields not zero-padded and a tenths
        ' digit added.
        Assert.Equal("9:5:7.0", FieldOf(c, "Ret_Sayi"))
        ' Time reads its argument as milliseconds: 2147483647 ms is 24 days, 20 h, 31 min and
        ' 23.647 s.
        Assert.Equal("24:20:31:23.647", c.Time(Integer.MaxValue))
    End Sub

    <Fact>
    Public Sub NamesWithSeparatorsAreRefused()
        Dim c As New HostLink_()
        Dim messages As New List(Of String)
        AddHandler c.GenericErr_, Sub(sender, message) messages.Add(message)
        ' Only the last name passes. The empty name fails without raising GenericErr_, so six
        ' messages come from seven refusals.
        Assert.Equal({False, False, False, False, False, False, False, True},
                     {"", "a,b", "a'b", "a/b", "a\b", "a" & ChrW(2), "a¶", "Tag 1"}.Select(Function(t) CBool(c.karekter(t))))
        ' Each message names the first separator found, followed by " Illegal Character".
        Assert.Equal({", Illegal Character", "' Illegal Character", "/ Illegal Character", "\ Illegal Character", ChrW(2) & " Illegal Character", "¶ Illegal Character"}, messages)
    End Sub

    <Fact>
    Public Sub ProposedNamesAndAddressesTakeTheFirstGap()
        Dim c As HostLink_ = Hosted()
        ' Stations 1, 3 and 4 use addresses 0, 1 and 3, the groups are 1 and 3, and the tag names
        ' are Tag_7 and Tag_x.
        c.LoadSettings_ = ProjectFile("A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'0,2", "C¶Group 1'Cycle 1", "C¶Group 3'Cycle 1",
                                      "B¶Station 3'1,2", "B¶Station 4'3,2",
                                      "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 1¶Tag_7¶Usigned int16¶0¶", "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 2¶Tag_x¶Usigned int16¶0¶")
        ' Station and group names take the first missing number, and the address takes the lowest
        ' unused value, 2.
        Assert.Equal("Station 2", c.StationNameBul())
        Assert.Equal(2, c.StationAdrBul())
        Assert.Equal("Group 2", c.GroupNameBul())
        ' The tag name is one past the highest numbered name, not the first gap, and Tag_x is
        ' ignored.
        Assert.Equal("Tag_8", c.TagNameBul())
        ' A reserved name counts as taken, so the next proposal becomes Tag_13.
        c.NotAvailableTagName({"Tag_12"})
        Assert.Equal("Tag_13", c.TagNameBul())
        ' A name already used or reserved gets "1" appended, and an unused one is returned as is.
        Assert.Equal("Tag_71", c.CopyTagNameKontrol("Tag_7"))
        Assert.Equal("Tag_121", c.CopyTagNameKontrol("Tag_12"))
        Assert.Equal("Tag_9", c.CopyTagNameKontrol("Tag_9"))
    End Sub

    <Fact>
    Public Sub TagRowsFollowTheTreeOrder()
        Dim c As HostLink_ = Hosted()
        ' The file lists the Group 2 tag before the Group 1 tag.
        c.LoadSettings_ = ProjectFile("A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'0,2", "C¶Group 1'Cycle 1", "C¶Group 2'Cycle 1",
                                      "Tag¶Station 1'0,2¶Group 2¶Cycle 1¶DM 5¶Tag_5¶Usigned int16¶0¶", "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 1¶Tag_1¶Usigned int16¶0¶")
        Dim group1 As TreeNode = c.TreeView1.Nodes(0).Nodes(0).Nodes(0)
        ClickNode(c, group1)
        c.DataGridView1.Rows.Add("DM 2", "Tag_2", "Usigned int16")
        ' Selecting another node stores the row typed into Group 1's grid.
        ClickNode(c, c.TreeView1.Nodes(0))
        Dim tags(,) As String = c.TagList_()
        ' Rows follow the tree's group order, not the file's, and the added DM 2 lands between DM
        ' 1 and DM 5.
        Assert.Equal({"Group 1", "Group 1", "Group 2"}, {tags(1, 0), tags(1, 1), tags(1, 2)})
        Assert.Equal({"DM 1", "DM 2", "DM 5"}, {tags(3, 0), tags(3, 1), tags(3, 2)})

        ' two groups of one name under a station: each of their rows is kept once
        Dim twin As HostLink_ = Hosted()
        twin.LoadSettings_ = ProjectFile("A¶Host Link'/dev/ttyS9,9600,Even,2,7,None,100,500", "B¶Station 1'0,2", "C¶Group 1'Cycle 1", "C¶Group 1'Cycle 2",
                                         "Tag¶Station 1'0,2¶Group 1¶Cycle 1¶DM 1¶Tag_1¶Usigned int16¶0¶")
        ' Both groups named "Group 1" would match this tag, and leaving the node must not store it
        ' twice.
        ClickNode(twin, twin.TreeView1.Nodes(0).Nodes(0).Nodes(0))
        ClickNode(twin, twin.TreeView1.Nodes(0))
        Assert.Equal(1, CType(twin.TagList_(), String(,)).GetLength(1))
    End Sub

End Class
