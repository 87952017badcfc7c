' Reads fixed-width payout records and slices each one into a header, a date, a race block and
' blocks of fixed-size entries. Accessors take a 1-based Index into one block and read whichever
' record was sliced last. Pat_Pay loads a single record from Yomi + ".pay2". Pay_Form reads every
' non-blank line of a given file and writes each record into three rows of frmPay.DataGridView1,
' calling the same accessors right after slicing each line.
Option Compare Text

Public Class pPay


    ''' <summary>
    ''' PayFile is set True once a file is read, and nothing here sets it back to False.
    ''' </summary>
    Private PayFile As Boolean
    Private strData As String
    Private strOdds As String

    Private DenText As String
    Private DenBaba As String
    Private DenDate As String
    Private SeiText As String
    Private PayText As String
    Private strSei As String
    Private strTan As String
    Private strFuk As String
    Private strWak As String
    Private strUma As String
    Private strWide As String
    Private strWakTan As String
    Private strUmaTan As String
    Private strSanFuk As String
    Private strSanTan As String
    Private strHenkan As String


    Private retUma1 As String
    Private retUma2 As String
    Private retUma3 As String
    Private retText As String

    ''' <summary>
    ''' These counters are class-level fields, and Pay_Form uses them as its row and column indexes.
    ''' </summary>
    Private i As Integer
    Private j As Integer
    Private k As Integer
    Private u As Integer
    Private t As Integer
    Private kz As Integer

    ''' <summary>
    ''' When the file is missing nothing is cleared, so the accessors keep returning the previously
    ''' loaded record.
    ''' </summary>
    Public Sub Pat_Pay(ByVal Yomi As String, ByVal Index As Integer)

        strData = ""
        If System.IO.File.Exists(Yomi + ".pay2") = True Then

            Dim sr As New System.IO.StreamReader(Yomi + ".pay2", System.Text.Encoding.Default)

            strData = sr.ReadToEnd()

            ' Only the last CRLF-separated record is kept, so earlier records in the file are not
            ' read here. A file ending in CRLF leaves an empty last element, so the line before it
            ' is taken.
            Dim strList As String() = Split(strData, vbCrLf)
            kz = strList.GetUpperBound(0)
            strData = strList(kz)
            If kz > 0 And strData.Trim = "" Then strData = strList(kz - 1)

            sr.Close()

            PayFile = True

            ' After the header, date and 4-character DenText come the entry blocks. strTan holds 3
            ' entries of 13 and strFuk 5 entries of 13. strWak and strUma each hold 3 entries of
            ' 15, strUmaTan 6 of 15 and strWide 9 of 15. strSanFuk holds 5 entries of 17,
            ' strSanTan 9 of 17, and strHenkan 9 entries of 15 from position 678.
            DenBaba = MidB(strData, 1, 8)
            DenDate = MidB(strData, 9, 8)
            DenText = MidB(strData, 17, 4)
            strTan = MidB(strData, 21, 39)
            strFuk = MidB(strData, 60, 65)
            strWak = MidB(strData, 125, 45)
            strUma = MidB(strData, 170, 45)
            strUmaTan = MidB(strData, 215, 90)
            strWide = MidB(strData, 305, 135)
            strSanFuk = MidB(strData, 440, 85)
            strSanTan = MidB(strData, 525, 153)
            strHenkan = MidB(strData, 678, 135)

        End If

    End Sub
    Public Function Baba() As String


        Return MidB(DenBaba, 1, 4)

    End Function
    Public Function Kaiji() As String


        Return MidB(DenBaba, 5, 2)

    End Function
    Public Function Nichi() As String


        Return MidB(DenBaba, 7, 2)

    End Function

    Public Function Year() As String

        Return MidB(DenDate, 1, 4)

    End Function
    Public Function Month() As String

        Return MidB(DenDate, 5, 2)

    End Function
    Public Function Day() As String

        Return MidB(DenDate, 7, 2)

    End Function

    ''' <summary>
    ''' Race is characters 3–4 of the 4-character DenText.
    ''' </summary>
    Public Function Race() As String

        Return MidB(DenText, 3, 2)

    End Function

    ''' <summary>
    ''' In a 13-character entry, the horse is 2 characters at Index×13−11 and the amount is 10
    ''' characters at Index×13−9. Index 2 reads 15–16 and 17–26.
    ''' </summary>
    Public Function Tan(ByVal Index As Integer) As String

        Return MidB(strTan, Index * 13 - 11, 2)

    End Function
    Public Function TanPay(ByVal Index As Integer) As String

        Return MidB(strTan, Index * 13 - 9, 10)

    End Function
    Public Function Fuk(ByVal Index As Integer) As String

        Return MidB(strFuk, Index * 13 - 11, 2)

    End Function
    Public Function FukPay(ByVal Index As Integer) As String

        Return MidB(strFuk, Index * 13 - 9, 10)

    End Function
    ''' <summary>
    ''' A 15-character entry holds two 2-character numbers at Index×15−13 and Index×15−11, and an
    ''' amount at Index×15−9. A blank first number marks an unused slot and gives "". Wak and Uma
    ''' trim each number, while Tan2 and Wide keep the padding.
    ''' </summary>
    Public Function Wak(ByVal Index As Integer) As String

        retText = ""
        retUma1 = MidB(strWak, Index * 15 - 13, 2)

        If retUma1.Trim <> "" Then

            retText = retUma1.Trim + "-" + MidB(strWak, Index * 15 - 11, 2).Trim

        End If

        Return retText

    End Function
    Public Function WakPay(ByVal Index As Integer) As String

        Return MidB(strWak, Index * 15 - 9, 10)

    End Function
    Public Function Uma(ByVal Index As Integer) As String

        retText = ""
        retUma1 = MidB(strUma, Index * 15 - 13, 2)

        If retUma1.Trim <> "" Then

            retText = retUma1.Trim + "-" + MidB(strUma, Index * 15 - 11, 2).Trim

        End If

        Return retText

    End Function
    Public Function UmaPay(ByVal Index As Integer) As String

        Return MidB(strUma, Index * 15 - 9, 10)

    End Function
    Public Function Tan2(ByVal Index As Integer) As String

        retText = ""
        retUma1 = MidB(strUmaTan, Index * 15 - 13, 2)

        If retUma1.Trim <> "" Then

            retText = retUma1 + "-" + MidB(strUmaTan, Index * 15 - 11, 2)

        End If

        Return retText

    End Function
    Public Function Tan2Pay(ByVal Index As Integer) As String

        Return MidB(strUmaTan, Index * 15 - 9, 10)

    End Function
    Public Function Wide(ByVal Index As Integer) As String

        retText = ""
        retUma1 = MidB(strWide, Index * 15 - 13, 2)

        If retUma1.Trim <> "" Then

            retText = retUma1 + "-" + MidB(strWide, Index * 15 - 11, 2)

        End If

        Return retText

    End Function
    Public Function WidePay(ByVal Index As Integer) As String

        Return MidB(strWide, Index * 15 - 9, 10)

    End Function
    ''' <summary>
    ''' A 17-character entry holds three numbers at Index×17−15, −13 and −11 and the amount at −9.
    ''' Index 1 reads 2–3, 4–5, 6–7 and 8–17.
    ''' </summary>
    Public Function Fuk3(ByVal Index As Integer) As String

        retText = ""
        retUma1 = MidB(strSanFuk, Index * 17 - 15, 2)

        If retUma1.Trim <> "" Then

            retText = retUma1 + "-" + MidB(strSanFuk, Index * 17 - 13, 2) + "-" + MidB(strSanFuk, Index * 17 - 11, 2)

        End If

        Return retText

    End Function
    Public Function Fuk3Pay(ByVal Index As Integer) As String

        Return MidB(strSanFuk, Index * 17 - 9, 10)

    End Function
    Public Function Tan3(ByVal Index As Integer) As String

        retText = ""
        retUma1 = MidB(strSanTan, Index * 17 - 15, 2)

        If retUma1.Trim <> "" Then

            retText = retUma1 + "-" + MidB(strSanTan, Index * 17 - 13, 2) + "-" + MidB(strSanTan, Index * 17 - 11, 2)

        End If

        Return retText

    End Function
    Public Function Tan3Pay(ByVal Index As Integer) As String

        Return MidB(strSanTan, Index * 17 - 9, 10)

    End Function
    ''' <summary>
    ''' Reads the same entries as Tan2 but joins the numbers with "&gt;" instead of "-". SanTan does
    ''' the same for Tan3.
    ''' </summary>
    Public Function UmaTan(ByVal Index As Integer) As String

        retText = ""
        retUma1 = MidB(strUmaTan, Index * 15 - 13, 2)

        If retUma1.Trim <> "" Then

            retText = retUma1 + ">" + MidB(strUmaTan, Index * 15 - 11, 2)

        End If

        Return retText

    End Function
    Public Function SanTan(ByVal Index As Integer) As String

        retText = ""
        retUma1 = MidB(strSanTan, Index * 17 - 15, 2)

        If retUma1.Trim <> "" Then

            retText = retUma1 + ">" + MidB(strSanTan, Index * 17 - 13, 2) + ">" + MidB(strSanTan, Index * 17 - 11, 2)

        End If

        Return retText

    End Function
    ''' <summary>
    ''' Returns the whole 15-character entry without splitting it.
    ''' </summary>
    Public Function Henkan(ByVal Index As Integer) As String

        Return MidB(strHenkan, Index * 15 - 14, 15)

    End Function
    ''' <summary>
    ''' Opens Yomi exactly as given, with no extension added. The grid must already hold three rows
    ''' per non-blank line and at least 22 columns, because no rows are added here.
    ''' </summary>
    Public Sub Pay_Form(ByVal Yomi As String)

        Dim dgv As DataGridView

        i = 0
        strData = ""
        dgv = frmPay.DataGridView1
        ' The previous file's rows are cleared first, so a file with fewer races leaves none behind.
        For k = 0 To dgv.RowCount - 1
            For u = 0 To dgv.ColumnCount - 1
                dgv.Item(u, k).Value = Nothing
            Next
        Next

        If System.IO.File.Exists(Yomi) = True Then

            Dim sr As New System.IO.StreamReader(Yomi, System.Text.Encoding.Default)

            While sr.EndOfStream <> True
                Dim line As String = sr.ReadLine()

                If line.Trim <> "" Then

                    ' Every block is sliced again for each line, so the accessors called below
                    ' read this line's record.
                    strData = line
                    DenBaba = MidB(strData, 1, 8)
                    DenDate = MidB(strData, 9, 8)
                    DenText = MidB(strData, 17, 4)
                    strTan = MidB(strData, 21, 39)
                    strFuk = MidB(strData, 60, 65)
                    strWak = MidB(strData, 125, 45)
                    strUma = MidB(strData, 170, 45)
                    strUmaTan = MidB(strData, 215, 90)
                    strWide = MidB(strData, 305, 135)
                    strSanFuk = MidB(strData, 440, 85)
                    strSanTan = MidB(strData, 525, 153)
                    strHenkan = MidB(strData, 678, 135)

                    i = i + 1
                    For j = 1 To 3

                        ' Line i fills rows 3i−3 to 3i−1, so for i = 2, j = 1 to 3 writes rows 3,
                        ' 4 and 5.
                        dgv.Item(0, i * 3 + j - 4).Value = Tan(j)
                        dgv.Item(1, i * 3 + j - 4).Value = TanPay(j)
                        dgv.Item(2, i * 3 + j - 4).Value = Fuk(j)
                        dgv.Item(3, i * 3 + j - 4).Value = FukPay(j)
                        ' Fuk entries 4 and 5 fill columns 4–5 on the first two rows only, while
                        ' Wide entries 4–6 fill columns 14–15.
                        If j <= 2 Then
                            dgv.Item(4, i * 3 + j - 4).Value = Fuk(j + 3)
                            dgv.Item(5, i * 3 + j - 4).Value = FukPay(j + 3)
                        End If
                        dgv.Item(6, i * 3 + j - 4).Value = Wak(j)
                        dgv.Item(7, i * 3 + j - 4).Value = WakPay(j)
                        dgv.Item(8, i * 3 + j - 4).Value = Uma(j)
                        dgv.Item(9, i * 3 + j - 4).Value = UmaPay(j)
                        dgv.Item(10, i * 3 + j - 4).Value = Tan2(j)
                        dgv.Item(11, i * 3 + j - 4).Value = Tan2Pay(j)
                        dgv.Item(12, i * 3 + j - 4).Value = Wide(j)
                        dgv.Item(13, i * 3 + j - 4).Value = WidePay(j)
                        dgv.Item(14, i * 3 + j - 4).Value = Wide(j + 3)
                        dgv.Item(15, i * 3 + j - 4).Value = WidePay(j + 3)
                        dgv.Item(16, i * 3 + j - 4).Value = Fuk3(j)
                        dgv.Item(17, i * 3 + j - 4).Value = Fuk3Pay(j)
                        dgv.Item(18, i * 3 + j - 4).Value = Tan3(j)
                        dgv.Item(19, i * 3 + j - 4).Value = Tan3Pay(j)
                    Next

                    ' Henkan entries 1–6 fill columns 20–21, two per row: entries 1–2 on the first
                    ' row, 3–4 on the second and 5–6 on the third.
                    For j = 1 To 2
                        dgv.Item(19 + j, i * 3 - 3).Value = Henkan(j)
                        dgv.Item(19 + j, i * 3 - 2).Value = Henkan(j + 2)
                        dgv.Item(19 + j, i * 3 - 1).Value = Henkan(j + 4)
                    Next

                End If
            End While

            sr.Close()

            PayFile = True
        End If

        dgv = Nothing

    End Sub

End Class
