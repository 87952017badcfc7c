Imports Xunit
Imports Pureodds2

Public Class PureoddsTests
    Implements IDisposable

    ''' <summary>
    ''' An instance field, so each test (xUnit builds one instance per test) gets its own folder,
    ''' which Dispose removes.
    ''' </summary>
    Private ReadOnly odz As String = IO.Path.Combine(IO.Path.GetTempPath(), "pure" & Guid.NewGuid.ToString("N")) & "\"

    Public Sub Dispose() Implements IDisposable.Dispose
        IO.Directory.Delete(odz, True)
    End Sub

    ' One .pay2 line: venue, 回, 日, date, race, then the win slot (horse r, payout r*100) and
    ' blank slots for the rest, 813 bytes in all.
    Private Shared Function PayLine(race As Integer) As String
        ' The race number is right-aligned to two places, and the win payout is right-aligned to
        ' ten; for example, race 7 gives " 7" and "       700".
        Return "東京0502" & "20240526" & " " & race.ToString.PadLeft(2) & "R" &
            " " & race.ToString.PadLeft(2) & (race * 100).ToString("#,0").PadLeft(10) & Space(779) & "z" & vbCrLf
    End Function

    <Fact>
    Public Sub PayoutFileIsListedByMonthAndShown()
        IO.Directory.CreateDirectory(odz & "2024")
        IO.File.WriteAllText(odz & "2024\東京20240526.pay2", String.Concat(Enumerable.Range(1, 12).Select(AddressOf PayLine)))
        IO.File.WriteAllText(odz & "2024\東京20240602.pay2", PayLine(7))
        ' Deleting the ini first means the write below starts a fresh file, which Confing_Open
        ' then loads to find dirOdz.
        IO.File.Delete(AppPath() & "Pureodds2.ini.config")
        Call New iniXML(AppPath() & "Pureodds2.ini.config").WriteProfileString("dirOdz", odz)
        Confing_Open()

        Dim frm = Global.Pureodds2.My.MyProject.Forms.frmPay
        frm.Show()
        frm.NumericUpDown1.Value = 2024
        ' Before a month is chosen, the list holds the 払戻一覧 entry plus both files of the year.
        Assert.Equal(3, frm.ComboBox2.Items.Count)
        ' ComboBox1 index n filters to month n: index 5 keeps only the 0526 file, and index 4
        ' (April) leaves only 払戻一覧.
        frm.ComboBox1.SelectedIndex = 5
        Assert.Equal({"払戻一覧", "東京20240526.pay2"}, frm.ComboBox2.Items.Cast(Of String))
        frm.ComboBox1.SelectedIndex = 4
        Assert.Equal(1, frm.ComboBox2.Items.Count)

        frm.ComboBox1.SelectedIndex = 5
        frm.ComboBox2.SelectedIndex = 1
        For race = 1 To 12
            Assert.Equal(race.ToString.PadLeft(2), frm.DataGridView1.Item(0, race * 3 - 3).Value)
            Assert.Equal((race * 100).ToString("#,0").PadLeft(10), frm.DataGridView1.Item(1, race * 3 - 3).Value)
        Next
        ' A file of one race after one of twelve: only its three rows are left filled.
        frm.ComboBox1.SelectedIndex = 6
        frm.ComboBox2.SelectedIndex = 1
        Assert.Equal(" 7", frm.DataGridView1.Item(0, 0).Value)
        For row = 3 To 35
            For col = 0 To 21
                Assert.Null(frm.DataGridView1.Item(col, row).Value)
            Next
        Next

        frm.NumericUpDown1.Value = 2023
        ' With no 2023 folder, the list is empty, without even the 払戻一覧 entry.
        Assert.Equal(0, frm.ComboBox2.Items.Count)

        frm.Location = New Point(40, 30)
        frm.Size = New Size(900, 600)
        frm.Close()
        ' The form is fetched again after Close, so the checks show that location and size are
        ' restored when it is reopened.
        frm = Global.Pureodds2.My.MyProject.Forms.frmPay
        frm.Show()
        Assert.Equal(New Point(40, 30), frm.Location)
        Assert.Equal(New Size(900, 600), frm.Size)
        frm.Close()
    End Sub

End Class
