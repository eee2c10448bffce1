Option Strict Off
Option Explicit On
Imports NDde.Server
Imports NDde           '20100929追加
Imports NDde.Client
Imports VB = Microsoft.VisualBasic
Imports System.Web.Mail


Partial Friend Class deal_Form
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The WithEvents text box, button and label fields let event handlers be attached with Handles
    ''' clauses; the numeric suffixes only tell apart controls of the same group.
    ''' </summary>
    Public WithEvents _kehaine_Text_14 As System.Windows.Forms.TextBox
    Public WithEvents _kehaine_Text_13 As System.Windows.Forms.TextBox
    Public WithEvents _kehaine_Text_12 As System.Windows.Forms.TextBox
    Public WithEvents _kai_Text_15 As System.Windows.Forms.TextBox
    Public WithEvents _kai_Text_14 As System.Windows.Forms.TextBox
    Public WithEvents _kai_Text_13 As System.Windows.Forms.TextBox
    Public WithEvents _kai_Text_12 As System.Windows.Forms.TextBox
    Public WithEvents _kai_Text_11 As System.Windows.Forms.TextBox
    Public WithEvents _kai_Text_10 As System.Windows.Forms.TextBox
    Public WithEvents refresh2_Command As System.Windows.Forms.Button
    Public WithEvents dde2_Command As System.Windows.Forms.Button
    Public WithEvents _uri2_Text_15 As System.Windows.Forms.TextBox
    Public WithEvents _uri2_Text_14 As System.Windows.Forms.TextBox
    Public WithEvents _uri2_Text_13 As System.Windows.Forms.TextBox
    Public WithEvents _uri2_Text_12 As System.Windows.Forms.TextBox
    Public WithEvents _uri2_Text_11 As System.Windows.Forms.TextBox
    Public WithEvents _uri2_Text_10 As System.Windows.Forms.TextBox
    Public WithEvents _kai2_Text_10 As System.Windows.Forms.TextBox
    Public WithEvents _kehaine2_Text_15 As System.Windows.Forms.TextBox
    Public WithEvents _kehaine2_Text_14 As System.Windows.Forms.TextBox
    Public WithEvents _kehaine2_Text_13 As System.Windows.Forms.TextBox
    Public WithEvents _kehaine2_Text_12 As System.Windows.Forms.TextBox
    Public WithEvents _kehaine2_Text_11 As System.Windows.Forms.TextBox
    Public WithEvents _kehaine2_Text_10 As System.Windows.Forms.TextBox
    Public WithEvents _kai2_Text_15 As System.Windows.Forms.TextBox
    Public WithEvents _kai2_Text_14 As System.Windows.Forms.TextBox
    Public WithEvents _kai2_Text_13 As System.Windows.Forms.TextBox
    Public WithEvents _kai2_Text_12 As System.Windows.Forms.TextBox
    Public WithEvents _kai2_Text_11 As System.Windows.Forms.TextBox
    Public WithEvents wmarketOrderPrice_Text As System.Windows.Forms.TextBox
    Public WithEvents wmarketOrderPrice2_Text As System.Windows.Forms.TextBox
    Public WithEvents CurrentPriceLabel As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label

    Private Sub administratorcheck()
        ' The flag is cleared first, so it stays False whenever either input is empty or the match
        ' below fails.
        administratorpasscheck = False
        Dim administrator_Anser_Cipher As String
        Dim administratorpasskeyCommaCutToken(100) As String
        Dim administratorpasskeyCommaCutCount As Short
        If administratorpasskey <> "" And administratorpassword <> "" Then

            'A：管理者パスワード条件制限
            administrator_Anser_Cipher = administratorpasskey
            ' Decipher is keyed by ktecstartdate, and the split on ":" that follows reads the same
            ' variable, so a different start date yields different tokens.
            Decipher(administrator_Anser_Cipher, ktecstartdate)
            token(administrator_Anser_Cipher, ":", administratorpasskeyCommaCutToken, administratorpasskeyCommaCutCount)

            Dim acceptadministratorKey As String
            acceptadministratorKey = "ADMIN_PASSWORD_PLACEHOLDER"


            ' Element 1 of the split must be the marker in exactly one of these two casings, and
            ' the typed password must equal the fixed literal; both conditions are needed.
            If (administratorpasskeyCommaCutToken(1) = "*administrator*" Or administratorpasskeyCommaCutToken(1) = "*ADMINISTRATOR*") And (administratorpassword = acceptadministratorKey) Then
                administratorpasscheck = True
            Else

            End If

        Else

        End If


    End Sub
    Private Sub analysischeck()
        ' Cleared first, so an empty key or password leaves the check failed.
        analysispasscheck = False
        Dim analysis_Anser_Cipher As String
        Dim analysispasskeyCommaCutToken(100) As String
        Dim analysispasskeyCommaCutCount As Short 'コンマカットトークン配列取得
        Dim analysispasskeyCypher(100) As String 'コンマカットトークン配列取得
        Dim analysispasskeyCypherCount As Short 'コンマカットトークン配列取得
        Dim analysisACCEPT As String
        If analysispasskey <> "" And analysispassword <> "" Then

            'A：認証パスワード条件制限
            analysis_Anser_Cipher = analysispasskey
            Decipher(analysis_Anser_Cipher, ktecstartdate)
            token(analysis_Anser_Cipher, ":", analysispasskeyCommaCutToken, analysispasskeyCommaCutCount)
            ' Element 2 of the deciphered key selects a record through AnalysisPasswordGet. That
            ' record is then split on ":" as well.
            analysis_Anser_Cipher = AnalysisPasswordGet(analysispasskeyCommaCutToken(2))
            token(analysis_Anser_Cipher, ":", analysispasskeyCypher, analysispasskeyCypherCount)
            analysisACCEPT = analysispasskeyCypher(2)

            ' Element 1 of both splits must be equal, and the typed password must equal element 2
            ' of the looked-up record.
            If analysispasskeyCommaCutToken(1) = analysispasskeyCypher(1) And analysispassword = analysisACCEPT Then
                analysispasscheck = True
            Else

            End If

        Else

        End If
    End Sub

    Public Sub calvafendaycheck(ByRef nowdate As Date)
        Dim Kteguard_Anser_Cipher As String 'ガード暗号解析文字列格納
        Dim kteguardCommaCutToken(100) As String 'コンマカットトークン配列取得
        Dim kteguardCommaCutCount As Short 'コンマカットトークン配列取得

        '全体のチェック開始フラグを立てる
        calvafenpasscheck = False
        ' The flag and the date are reset on every call, so each result depends only on this run's
        ' checks.
        calvafenpassdate = "2000/01/01"

        ' When calvafenday is empty, the date checks are skipped, but the version check at the end
        ' still runs.
        If calvafenday <> "" Then '＝空白の場合は古いバージョン又は展開工程にエラーがあると判断する

            'A：ガード条件制限
            Kteguard_Anser_Cipher = calvafenday
            ' The key joins the start date and the start version, so changing either one alters
            ' how the stored day deciphers.
            Decipher(Kteguard_Anser_Cipher, calvafenstartdate & calvafenstartversion)
            ' The yyyy/MM/dd strings compare in calendar order. It passes only when the deciphered
            ' day falls from today up to 366 days ahead: a day 30 days ahead passes, while one 400
            ' days ahead matches neither branch and changes nothing.
            If IsDate(Kteguard_Anser_Cipher) And Kteguard_Anser_Cipher <> "1960/03/30" And Format(nowdate, "yyyy/MM/dd") <> "1960/03/30" And Kteguard_Anser_Cipher <= Format(Date.FromOADate(nowdate.ToOADate + 366#), "yyyy/MM/dd") And Kteguard_Anser_Cipher >= Format(nowdate, "yyyy/MM/dd") Then
                calvafenpasscheck = True 'ガードのチェック開始
                calvafenpassdate = Kteguard_Anser_Cipher
            Else
                ' A past date, other than the marker string, resets the start date and version and
                ' stores the enciphered marker. On later calls the marker fails every branch here,
                ' so the flag stays False.
                If IsDate(Kteguard_Anser_Cipher) And Kteguard_Anser_Cipher <> "1960/03/30" And Format(nowdate, "yyyy/MM/dd") <> "1960/03/30" And Kteguard_Anser_Cipher < Format(nowdate, "yyyy/MM/dd") Then
                    calvafenstartdate = Format(nowdate, "yyyy/MM/dd")
                    ' The version string is major.minor.revision plus the current seconds, each
                    ' padded to two digits, so two resets seldom produce the same key.
                    calvafenstartversion = Format(My.Application.Info.Version.Major, "00") & "." & Format(My.Application.Info.Version.Minor, "00") & "." & Format(My.Application.Info.Version.Revision, "00") & "." & Format(TimeOfDay, "ss")
                    Kteguard_Anser_Cipher = "1960/03/30"
                    Encipher(Kteguard_Anser_Cipher, calvafenstartdate & calvafenstartversion)
                    calvafenday = Kteguard_Anser_Cipher
                    Kteguard_Anser_Cipher = calvafenstartversion
                    ' The version is enciphered under a fixed key rather than the date-based one,
                    ' so the final check can decode it without knowing the start date.
                    Encipher(Kteguard_Anser_Cipher, "calvafencipher")
                    eccipherautoversion = Kteguard_Anser_Cipher
                    subPutDravatixRege(0)
                    '20101104 追加
                    MsgBox("「株てくおーと」の利用可能期間が経過しました。", vbExclamation, "株てくおーと")
                Else

                    ' A value that does not decipher to a date becomes "2000/01/01". On the next
                    ' call that past date takes the reset branch above.
                    If IsDate(Kteguard_Anser_Cipher) = False Then
                        Kteguard_Anser_Cipher = "2000/01/01" '機能使用不可日
                        Encipher(Kteguard_Anser_Cipher, calvafenstartdate & calvafenstartversion)
                        calvafenday = Kteguard_Anser_Cipher
                        subPutDravatixRege(0)
                    Else

                    End If

                End If

            End If

        Else

        End If

        'バージョンチェック
        Kteguard_Anser_Cipher = eccipherautoversion
        ' This always runs last and can only turn a pass into a fail.
        Decipher(Kteguard_Anser_Cipher, "calvafencipher")
        ' The pass flag is cleared when the stored version no longer deciphers to
        ' calvafenstartversion or when either value is empty.
        If Kteguard_Anser_Cipher <> calvafenstartversion Or Kteguard_Anser_Cipher = "" Or calvafenstartversion = "" Then
            calvafenpasscheck = False
        Else

        End If

    End Sub

End Class
