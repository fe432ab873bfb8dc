' Validates typed values against a set of data type names and formats millisecond counts as time
' text. It also moves one group's tag rows between the two grids. integer_kontrol and S5Time
' return True or False and, on success, leave their text in the shared field Ret_Sayi. TimeOfDay
' and Time return the string directly. Every time string joins its fields with AyracTime and pads
' no field with zeros. GroupGetir and GroupGotur use the same column mapping in opposite
' directions: DataGridView2 columns 3 to 7 pair with DataGridView1 columns 0 to 4.
Partial Public Class HostLink_
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Returns True or False as Object, and only a True result writes Ret_Sayi. Read Ret_Sayi right
    ''' after a True result. The trailing space, '-' and '+' checks further down run before the type
    ''' name is tested, so they apply to Floatpoint, Boolean and every integer type alike.
    ''' </summary>
    Public Function integer_kontrol(ByVal tip As String, ByVal textt As String)
        Dim MinString As String
        Dim MaxString As String
        Dim a As Integer
        Dim TarihSayf As Date
        Dim FloatDeger As Single

        If tip = "Date" Then
            Try
                TarihSayf = CDate(textt)
                ' Only years 1991 to 2167 pass. Text that CDate cannot parse throws and ends in
                ' the Catch as False.
                If TarihSayf.Year > 1990 And TarihSayf.Year < 2168 Then
                    Ret_Sayi = TarihSayf.ToShortDateString
                    integer_kontrol = True
                Else
                    integer_kontrol = False
                End If
            Catch ex As Exception
                integer_kontrol = False
            End Try
        ElseIf tip = "Time Of Day" Then
            Try
                Dim Saat As Date = CDate(textt)
                ' Neither the time fields nor the milliseconds are padded. For example,
                ' 14:05:09.005 becomes 14, 5 and 9 joined by AyracTime, followed by ".5".
                Ret_Sayi = Saat.Hour & AyracTime & Saat.Minute & AyracTime & Saat.Second & "." & Mid(Saat.Millisecond.ToString, 1, 3)
                integer_kontrol = True
            Catch ex As Exception
                integer_kontrol = False
            End Try
        Else
            ' The default range of 0 to 1 stays in force for any type name not matched below. The
            ' limits are held as strings and turned back into numbers with Val when compared.
            MinString = 0
            MaxString = 1

            If textt = "" Then
                integer_kontrol = False
            ElseIf Mid(textt, textt.Length, 1) = " " Then
                integer_kontrol = False
            ElseIf Mid(textt, textt.Length, 1) = "-" Then
                integer_kontrol = False
            ElseIf Mid(textt, textt.Length, 1) = "+" Then
                integer_kontrol = False
            ElseIf tip = "Floatpoint" Then
                If textt = "" Then
                    integer_kontrol = False
                ElseIf Mid(textt, textt.Length, 1) = " " Then
                    integer_kontrol = False
                ElseIf Mid(textt, textt.Length, 1) = "-" Then
                    integer_kontrol = False
                ElseIf Mid(textt, textt.Length, 1) = "+" Then
                    integer_kontrol = False
                ElseIf IsNumeric(textt) Then
                    ' IsNumeric has already screened the text, but if CSng still throws the result
                    ' is False. Ret_Sayi gets CStr of the Single, so the stored text is the
                    ' Single's own formatting rather than the typed text.
                    Try
                        FloatDeger = CSng(textt)
                        Ret_Sayi = CStr(FloatDeger)
                        integer_kontrol = True
                    Catch ex As Exception
                        integer_kontrol = False
                    End Try
                Else
                    integer_kontrol = False
                End If
            ElseIf tip = "Boolean" Then
                ' A numeric text passes only when Val gives exactly 0 or 1, so "1" gives "True".
                ' Any other number falls through to the word checks and ends in False.
                If IsNumeric(textt) Then
                    If Val(textt) = 0 Then : Ret_Sayi = "False" : Return True : End If
                    If Val(textt) = 1 Then : Ret_Sayi = "True" : Return True : End If
                End If
                ' Only all-lower, all-upper or capitalized spellings are accepted, so a mixed
                ' spelling such as "tRUE" is rejected.
                If textt = "false" Then : textt = "False" : End If
                If textt = "FALSE" Then : textt = "False" : End If
                If textt = "true" Then : textt = "True" : End If
                If textt = "TRUE" Then : textt = "True" : End If
                If textt = "False" Then : Ret_Sayi = "False" : Return True : End If
                If textt = "True" Then : Ret_Sayi = "True" : Return True : End If
                Return False
            Else
                ' Type names must match these strings exactly, spelling included. Each If only
                ' sets the range and does not stop the Ifs that follow.
                If tip = "Bcd" Then
                    MinString = 0
                    MaxString = 9999
                End If
                If tip = "Long Bcd" Then
                    MinString = 0
                    MaxString = 99999999
                End If
                If tip = "Usigned int16" Then
                    MinString = 0
                    MaxString = 65535
                End If
                If tip = "Signed int16" Then
                    MinString = -32768
                    MaxString = 32767
                End If
                If tip = "Usigned int32" Then
                    MinString = 0
                    MaxString = 4294967295
                End If
                If tip = "Signed int32" Then
                    MinString = -2147483648
                    MaxString = 2147483647
                End If

                ' Any exponent letter or decimal separator rejects the text, so only whole numbers
                ' pass even when IsNumeric accepts "1e3" or "2.0". For example, "Signed int16"
                ' with "-40000" passes the character scan, but Val gives -40000, which is below
                ' -32768, so the result is False.
                If IsNumeric(textt) Then
                    For a = 1 To textt.Length
                        If Mid(textt, a, 1) = "e" Or Mid(textt, a, 1) = "E" Then
                            Return False
                        End If
                        If Mid(textt, a, 1) = "," Or Mid(textt, a, 1) = "." Then
                            Return False
                        End If
                    Next
                    If Val(textt) > Val(MaxString) Then
                        Return False
                    End If
                    If Val(textt) < Val(MinString) Then
                        Return False
                    End If
                    ' The text is stored exactly as typed, so leading zeros such as "007" are
                    ' kept.
                    Ret_Sayi = textt
                    Return True
                Else
                    Return False
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' Formats a millisecond count with a resolution that coarsens as the value grows: 10 s steps
    ''' above 999499, 1 s above 99949, 100 ms above 994, otherwise 10 ms. CLng and CInt round half
    ''' to even. Each unit is therefore rounded first and then stepped down by one whenever its
    ''' total exceeds the input, which leaves a floored value.
    ''' </summary>
    Public Function S5Time(ByVal TotalMiliSec As UInteger)
        Dim Inthour As Integer
        Dim IntMin As Integer
        Dim IntSec As Integer
        Dim IntMiliSec As Long
        Try
            ' Values above 9990000 ms return False without touching Ret_Sayi.
            If TotalMiliSec > 9990000 Then
                Return False
            ElseIf TotalMiliSec > 999499 Then         'hour,min,sec
                ' Example: 1234567 ms rounds to 1230000. Hours are CInt(0.34)=0 and minutes are
                ' CInt(20.5)=20 (half to even). Seconds are (1230000-1200000)/1000=30, so the text
                ' is 0, 20 and 30 joined by AyracTime plus ".0".
                IntMiliSec = CLng(TotalMiliSec / 10000)
                IntMiliSec = IntMiliSec * 10000
                Inthour = CInt(TotalMiliSec / 3600000)
                If (Inthour * 3600000) > TotalMiliSec Then
                    Inthour = Inthour - 1
                End If
                IntMin = CInt((IntMiliSec - (Inthour * 3600000)) / 60000)           'HATA:min=24,hour=0,sec=15 sonucu 23,59,45
                If (IntMin * 60000) + (Inthour * 3600000) > TotalMiliSec Then
                    IntMin = IntMin - 1
                End If
                IntSec = CInt((IntMiliSec - (IntMin * 60000) - (Inthour * 3600000)) / 1000)     'HATA:min=24,hour=0,sec=15 sonucu 23,59,45
                ' Rounding the total up can push seconds or minutes to 60, and these carries move
                ' the excess into the next unit.
                If IntSec > 59 Then
                    IntSec = 0
                    IntMin = IntMin + 1
                End If
                If IntMin > 59 Then
                    IntMin = 0
                    Inthour = Inthour + 1
                End If
                Ret_Sayi = Inthour.ToString & AyracTime & IntMin.ToString & AyracTime & IntSec.ToString & ".0"            'Tagların girildiği textbox'a aktarılıyor
                Return True
            ElseIf TotalMiliSec > 99949 Then          '0.0
                ' Example: 125600 ms rounds to 126000. Minutes are CInt(2.09)=2 and seconds are
                ' (126000-120000)/1000=6, giving 0, 2 and 6 joined by AyracTime plus ".0".
                IntMiliSec = CLng(TotalMiliSec / 1000)
                IntMiliSec = IntMiliSec * 1000
                Ret_Sayi = "0" & AyracTime                                     'hour=0
                IntMin = CInt(TotalMiliSec / 60000)
                If (IntMin * 60000) > TotalMiliSec Then
                    IntMin = IntMin - 1
                End If
                IntSec = CInt((IntMiliSec - (IntMin * 60000)) / 1000)
                If IntSec > 59 Then
                    IntSec = 0
                    IntMin = IntMin + 1
                End If
                Ret_Sayi = Ret_Sayi & IntMin.ToString & AyracTime & IntSec.ToString & ".0"      'Tagların girildiği textbox'a aktarılıyor
                Return True
            ElseIf TotalMiliSec > 994 Then            '00.00
                IntMiliSec = CLng(TotalMiliSec / 100)
                IntMiliSec = IntMiliSec * 100
                Ret_Sayi = "0" & AyracTime                                     'hour=0
                IntMin = CInt(TotalMiliSec / 60000)
                If (IntMin * 60000) > TotalMiliSec Then
                    IntMin = IntMin - 1
                End If

                ' Seconds are floored against the unrounded input, so any rounding surplus lands
                ' in the millisecond remainder, and a remainder above 900 is carried as one more
                ' second. Example: 1950 ms rounds to 2000. Seconds step from 2 down to 1 because
                ' 2000 > 1950. The remainder of 1000 then becomes 0 and seconds go back to 2.
                IntSec = CInt((IntMiliSec - (IntMin * 60000)) / 1000)
                If (IntSec * 1000) + (IntMin * 60000) > TotalMiliSec Then
                    IntSec = IntSec - 1
                End If
                IntMiliSec = IntMiliSec - (IntMin * 60000) - (IntSec * 1000)
                If IntMiliSec > 900 Then
                    IntMiliSec = 0
                    IntSec = IntSec + 1
                End If

                If IntSec > 59 Then
                    IntSec = 0
                    IntMin = IntMin + 1
                End If
                ' The fraction is printed as whole milliseconds, so 1500 ms gives "1.500", not
                ' "1.5".
                Ret_Sayi = Ret_Sayi & IntMin.ToString & AyracTime & IntSec.ToString & "." & IntMiliSec.ToString       'Tagların girildiği textbox'a aktarılıyor
                Return True
            Else                                    '0.00
                ' Example: 994 ms gives CLng(99.4)=99, that is 990, shown as 0, 0 and "0.990".
                IntMiliSec = CLng(TotalMiliSec / 10)    'min=0, hour=0
                IntMiliSec = IntMiliSec * 10
                Ret_Sayi = "0" & AyracTime & "0" & AyracTime & "0." & IntMiliSec.ToString
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Splits milliseconds since midnight into hour, minute, second and millisecond, using the same
    ''' round-then-step-down method with CByte. Example: for 45296789, hour 13 steps down to 12,
    ''' minute 35 to 34 and second 57 to 56, leaving 789 ms. The result is 12, 34 and 56 joined by
    ''' AyracTime plus ".789".
    ''' </summary>
    Public Function TimeOfDay(ByVal TotalMiliSec As UInteger)
        Dim Inthour As Byte
        Dim IntMin As Byte
        Dim IntSec As Byte
        Dim IntMiliSec As Int16
        ' Anything past 86399999 ms (23:59:59.999) returns a zero time instead of failing.
        If TotalMiliSec > 86399999 Then
            Return "0" & AyracTime & "0" & AyracTime & "0.0"
        Else
            Inthour = CByte(TotalMiliSec / 3600000)
            If (Inthour * 3600000) > TotalMiliSec Then
                Inthour = Inthour - 1
            End If
            IntMin = CByte((TotalMiliSec - (Inthour * 3600000)) / 60000)
            If (IntMin * 60000) + (Inthour * 3600000) > TotalMiliSec Then
                IntMin = IntMin - 1
            End If
            IntSec = CByte((TotalMiliSec - (IntMin * 60000) - (Inthour * 3600000)) / 1000)
            If (IntSec * 1000) + (IntMin * 60000) + (Inthour * 3600000) > TotalMiliSec Then
                IntSec = IntSec - 1
            End If
            IntMiliSec = CShort(TotalMiliSec - (IntSec * 1000) - (IntMin * 60000) - (Inthour * 3600000))
            Return Inthour & AyracTime & IntMin & AyracTime & IntSec & "." & IntMiliSec           'Tagların girildiği textbox'a aktarılıyor
        End If
    End Function

    ''' <summary>
    ''' Formats a signed duration as days, hours, minutes, seconds and milliseconds, with a leading
    ''' "-" for negative input. The sign is removed first so the floor-by-correction steps work on a
    ''' positive value. Example: -90061001 gives 1 day, 1 h, 1 min, 1 s and 1 ms, returned as "-1",
    ''' 1, 1 and 1 joined by AyracTime plus ".1".
    ''' </summary>
    Public Function Time(ByVal TotalMiliSec As Integer)
        Dim IntDay As Byte
        Dim Inthour As Byte
        Dim IntMin As Byte
        Dim IntSec As Byte
        Dim IntMiliSec As Int16
        Dim Negatif As Boolean

        If TotalMiliSec < 0 Then
            TotalMiliSec = TotalMiliSec * -1
            Negatif = True
        End If

        ' The largest Integer is about 24.8 days, so the day count fits in a Byte.
        IntDay = CByte(TotalMiliSec / 86400000)
        If (IntDay * 86400000L) > TotalMiliSec Then
            IntDay = IntDay - 1
        End If

        Inthour = CByte((TotalMiliSec - (IntDay * 86400000)) / 3600000)
        If (Inthour * 3600000) + (IntDay * 86400000L) > TotalMiliSec Then
            Inthour = Inthour - 1
        End If

        IntMin = CByte((TotalMiliSec - (Inthour * 3600000) - (IntDay * 86400000)) / 60000)
        If (IntMin * 60000) + (Inthour * 3600000) + (IntDay * 86400000L) > TotalMiliSec Then
            IntMin = IntMin - 1
        End If

        IntSec = CByte((TotalMiliSec - (IntMin * 60000) - (Inthour * 3600000) - (IntDay * 86400000)) / 1000)
        If (IntSec * 1000) + (IntMin * 60000) + (Inthour * 3600000) + (IntDay * 86400000L) > TotalMiliSec Then
            IntSec = IntSec - 1
        End If

        IntMiliSec = CShort(TotalMiliSec - (IntSec * 1000) - (IntMin * 60000) - (Inthour * 3600000) - (IntDay * 86400000))

        If Negatif = False Then
            Return IntDay & AyracTime & Inthour & AyracTime & IntMin & AyracTime & IntSec & "." & IntMiliSec           'Tagların girildiği textbox'a aktarılıyor
        Else
            Return "-" & IntDay & AyracTime & Inthour & AyracTime & IntMin & AyracTime & IntSec & "." & IntMiliSec           'Tagların girildiği textbox'a aktarılıyor
        End If
    End Function

    ''' <summary>
    ''' The group name is split at the apostrophe, and only the part before it is matched against
    ''' column 1 of DataGridView2. Matching rows are appended to DataGridView1 without clearing it.
    ''' Error texts are copied for every mapped column except source column 6.
    ''' </summary>
    Private Sub GroupGetir(ByVal GroupName As String)
        Dim SelectedGroupName() As String
        SelectedGroupName = Split(GroupName, "'")
        Dim EK As Integer
        ' With AllowUserToAddRows on, the empty new-row placeholder stays last and Rows.Add puts
        ' the real row above it. The added row therefore sits at RowCount-2 instead of RowCount-1.
        If DataGridView1.AllowUserToAddRows = False Then
            EK = 1
        Else
            EK = 2
        End If

        For i = 0 To DataGridView2.RowCount - 1
            If SelectedGroupName(0) = DataGridView2.Rows(i).Cells(1).Value Then
                DataGridView1.Rows.Add()
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(0).Value = DataGridView2.Rows(i).Cells(3).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(1).Value = DataGridView2.Rows(i).Cells(4).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(2).Value = DataGridView2.Rows(i).Cells(5).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(3).Value = DataGridView2.Rows(i).Cells(6).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(4).Value = DataGridView2.Rows(i).Cells(7).Value
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(0).ErrorText = DataGridView2.Rows(i).Cells(3).ErrorText
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(1).ErrorText = DataGridView2.Rows(i).Cells(4).ErrorText
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(2).ErrorText = DataGridView2.Rows(i).Cells(5).ErrorText
                DataGridView1.Rows(DataGridView1.RowCount - EK).Cells(4).ErrorText = DataGridView2.Rows(i).Cells(7).ErrorText
            End If
        Next
        If Connect.Enabled = False Then
            SenkronYap()
        Else
            HataKontrol()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the group's rows in DataGridView2 with the current contents of DataGridView1,
    ''' keeping them at the position of the group's first old row.
    ''' </summary>
    Private Sub GroupGotur(ByVal GroupName As String)
        Dim SelectedGroupName As String = Nothing
        ' Searches third-level tree nodes for GroupName and keeps the text of the matching node's
        ' parent for column 0. With no match it stays Nothing, and with several matches the last
        ' one found wins.
        For i = 0 To TreeView1.Nodes.Count - 1
            For a = 0 To TreeView1.Nodes(i).Nodes.Count - 1
                For b = 0 To TreeView1.Nodes(i).Nodes(a).Nodes.Count - 1
                    If GroupName = TreeView1.Nodes(i).Nodes(a).Nodes(b).Text Then
                        SelectedGroupName = TreeView1.Nodes(i).Nodes(a).Text
                    End If
                Next
            Next
        Next


        Dim d As Integer
        Dim GName() As String
        ' GroupName must contain an apostrophe, because GName(1) is read below for column 2.
        GName = Split(GroupName, "'")

        ' The array is sized one past the row count so it can hold the index of every row even if
        ' all of them match.
        Dim satirno(0 To DataGridView2.RowCount) As Integer
        For i = 0 To DataGridView2.RowCount - 1
            If GName(0) = DataGridView2.Rows(i).Cells(1).Value Then
                satirno(d) = i
                d = d + 1
            End If
        Next
        ' Matching indexes were collected in ascending order, so removing from the highest down
        ' keeps the remaining indexes valid. Example: matches at rows 3, 4 and 7 are removed in
        ' the order 7, 4, 3, and the new rows are inserted starting at row 3.
        d = d - 1
        For i = 0 To d
            DataGridView2.Rows.Remove(DataGridView2.Rows(satirno(d - i)))
        Next
        ' When no row matched, d is -1 and the new rows are inserted at the end of DataGridView2.
        If d < 0 Then
            satirno(0) = DataGridView2.RowCount
        End If
        Dim EK As Integer
        If DataGridView1.AllowUserToAddRows = False Then
            EK = 1
        Else
            EK = 2
        End If
        ' With EK set to 2, the upper bound RowCount-2 skips the new-row placeholder. With EK set
        ' to 1, every row is copied.
        For i = 0 To DataGridView1.RowCount - EK
            DataGridView2.Rows.Insert(satirno(0) + i, New Object() {})
            DataGridView2.Rows(satirno(0) + i).Cells(0).Value = SelectedGroupName
            DataGridView2.Rows(satirno(0) + i).Cells(1).Value = GName(0)
            DataGridView2.Rows(satirno(0) + i).Cells(2).Value = GName(1)
            DataGridView2.Rows(satirno(0) + i).Cells(3).Value = DataGridView1.Rows(i).Cells(0).Value
            DataGridView2.Rows(satirno(0) + i).Cells(4).Value = DataGridView1.Rows(i).Cells(1).Value
            DataGridView2.Rows(satirno(0) + i).Cells(5).Value = DataGridView1.Rows(i).Cells(2).Value
            DataGridView2.Rows(satirno(0) + i).Cells(6).Value = DataGridView1.Rows(i).Cells(3).Value
            DataGridView2.Rows(satirno(0) + i).Cells(7).Value = DataGridView1.Rows(i).Cells(4).Value
            DataGridView2.Rows(satirno(0) + i).Cells(3).ErrorText = DataGridView1.Rows(i).Cells(0).ErrorText
            DataGridView2.Rows(satirno(0) + i).Cells(4).ErrorText = DataGridView1.Rows(i).Cells(1).ErrorText
            DataGridView2.Rows(satirno(0) + i).Cells(5).ErrorText = DataGridView1.Rows(i).Cells(2).ErrorText
            DataGridView2.Rows(satirno(0) + i).Cells(7).ErrorText = DataGridView1.Rows(i).Cells(4).ErrorText
        Next

        ' TagCount shows the total row count of DataGridView2 after the replacement, and TagDiz
        ' runs last.
        TagCount.Text = DataGridView2.RowCount
        TagDiz()

    End Sub

End Class
