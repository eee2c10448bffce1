' Builds the outgoing request string for one order screen, picked by the numeric id in selectid.
' For each id, the field names the request needs go into the class-level array parm, starting at
' index 1. parmcount is set to the last index used, and only then is data passed to one of three
' helpers: fncGetSendParm, fncGetSendParm4 or fncGetSendParmx. The helpers take only data, so parm
' and parmcount must be filled before every call. Ids whose request carries the thirteen
' underscore-prefixed page fields take two passes, and the two results are joined with an
' ampersand. After the method returns, parm and parmcount still hold the last list loaded.
Option Strict Off
Option Explicit On

Partial Friend Class deal_Form
	Inherits System.Windows.Forms.Form
	
	'発注用・訂正用・取消用の画面毎データ解析処理
	'
	'引数：data			: 送信データの領域
	'         selectid : 指定発注方法(登録レコードのID)
	'戻り値：変換処理を施した送信データ
	'
	'一括売　1000
	'差益抽出　1010
	'特定口座　1020
	'制度区分　1022
	'単価・株数の自動計算設定
	Private Function fncMakeSendParm(ByRef data As String, ByRef selectid As Short) As String

		' dataTmp1 receives the first pass of a two-pass case, which is the thirteen underscore
		' page fields run through fncGetSendParmx. dataTmp2 receives the second pass, which is the
		' screen's own fields run through fncGetSendParm.
		Dim dataTmp1 As String
		Dim dataTmp2 As String

        ' Both start empty so they are defined on every path. Only the two-pass cases read them,
        ' and those cases always assign both before joining.
        dataTmp1 = ""
        dataTmp2 = ""

        ' The result is cleared before the Select. A selectid that matches no Case, such as 9999,
        ' therefore returns an empty string, and no helper is called.
        fncMakeSendParm = ""

		' Each Case writes names from parm(1) upward and sets parmcount to the highest index
		' written. Slots above parmcount are never cleared, so they keep names from earlier calls;
		' parmcount alone marks where the current list ends. selectid is a Short, so the largest
		' id here, 24000, is still below the type's limit of 32767.
		Select Case selectid
			' New-order entry list: sixteen names, including the BV_SessionID and BV_EngineID
			' pair, handled by fncGetSendParm. Case 2000 loads the same sixteen names in the same
			' order.
			Case 1000
				'一括売
				parm(1) = "dscrCd" '銘柄コード
				parm(2) = "dscrNm" '銘柄名
				parm(3) = "hiddenMarketCd" '市場コード
				parm(4) = "marketNm" '市場名
				parm(5) = "stopOrderType" '逆指値チェックフラグ
				parm(6) = "newStopOrderType"
				parm(7) = "priceFlag"
				parm(8) = "marketExecCond" '成行条件
				parm(9) = "waitExecCond" '待機条件
				parm(10) = "BV_SessionID" 'セッションID
				parm(11) = "BV_EngineID" 'エンジンID
				parm(12) = "type" 'type
				parm(13) = "sub_type" 'sub_type
				parm(14) = "local" 'local
				parm(15) = "eventType"
				parm(16) = "orderSequence" 'orderSequence
				parmcount = 16

				' parm and parmcount are both set above, so this call sees exactly indices 1 to
				' 16.
				fncMakeSendParm = fncGetSendParm(data)
			' Confirm step with three names. Case 2010 repeats this list exactly. The spelling
			' dscrCD here differs in case from dscrCd in the entry lists, and each list keeps its
			' own spelling.
			Case 1010 'day trading next day deal difference check
				'差益抽出
				parm(1) = "commitFlg" 'フォーム値
				parm(2) = "dscrCD" '銘柄コード
				parm(3) = "conditionKbn" 'フォーム値
				parmcount = 3

				' A three-name list. parm(4) onward may still hold names from a previous call, but
				' parmcount 3 stops the list at conditionKbn.
				fncMakeSendParm = fncGetSendParm(data)
			' A single-name list. It is shared with Case 2020, which loads the same name.
			Case 1020 'trade special
				'特定口座選択
				parm(1) = "WZX_ENV_LOGIN_TUSK_RYUSHU_ID"
				' With parmcount at 1, only parm(1) belongs to this request, even though slots 2
				' onward are left as they were.
				parmcount = 1

				fncMakeSendParm = fncGetSendParm(data)
            ' Seventeen names in four groups: the base fields, a t_ prefixed block, three numbered
            ' i_stock_sec_code names with three matching chk_code names, and two sequence fields.
            ' All seventeen go through fncGetSendParm.
            Case 1022 'stock_sec_code_mul special
                '制度区分変更
                parm(1) = "stock_sec_code_mul"
                parm(2) = "exchange_code"
                parm(3) = "s_rkbn"
                '120713 元に記載なし
                parm(4) = "t_stock_sec"
                parm(5) = "t_business_type"
                parm(6) = "t_exchange_code"
                parm(7) = "t_display_select"
                parm(8) = "t_ref_from"
                parm(9) = "t_ref_to"

                parm(10) = "i_stock_sec_code1"
                parm(11) = "i_stock_sec_code2"
                parm(12) = "i_stock_sec_code3"

                parm(13) = "chk_code1"
                parm(14) = "chk_code2"
                parm(15) = "chk_code3"

                parm(16) = "seq_no"
                parm(17) = "sec_seq"

                ' 17 equals the last index written above. Adding a name means raising this count
                ' too, or the extra slot is ignored.
                parmcount = 17

                fncMakeSendParm = fncGetSendParm(data)
            ' First of the cases handled by fncGetSendParm4. Their lists start with a WINID_ name
            ' or contain GUID or dotted names. Seven names are loaded, ending with PriceRefresh.
            Case 1030

                '単価・株数の自動計算設定
                parm(1) = "WINID_MEMBERS_TRADE_KABUBUY"
                parm(2) = "PriceCondition412"
                parm(3) = "StockCode"
                parm(4) = "Market"
                parm(5) = "AmountUnit"
                parm(6) = "StockName"
                parm(7) = "PriceRefresh"

                parmcount = 7

                ' fncGetSendParm4 is used here instead of fncGetSendParm. Which helper a case
                ' calls is fixed per id and does not depend on the list length.
                fncMakeSendParm = fncGetSendParm4(data)
            ' Order entry list with 29 names: trade type, symbol and market, stop-order fields,
            ' insider confirmation, settlement and tax codes, commission course, limit-warning
            ' fields and the session block. Case 3100 loads the same 29 names in the same order.
            Case 1100
                '一括売
                parm(1) = "tradeType" '取引区分
                parm(2) = "dscrCd" '銘柄コード
                parm(3) = "dscrNm" '銘柄名
                parm(4) = "marketCd" '市場コード
                parm(5) = "execCondCd" '執行条件
                parm(6) = "orderValue" '発注株数
                parm(7) = "marketOrderKbn" '成行市場区分
                parm(8) = "marketOrderPrice" '成行値段
                parm(9) = "stopOrderType" '逆指値チェックフラグ
                parm(10) = "stopCondPrice" '逆指値条件不成立時値段
                parm(11) = "stopCondKbn" '逆指値条件不成立時区分
                parm(12) = "stopOrderKbn" '現在値逆指値区分
                parm(13) = "stopPrice" '逆指値発動値段
                parm(14) = "insiderKbn" 'インサイダー情報確認区分
                parm(15) = "insiderReason" 'インサイダー情報確認理由
                parm(16) = "settlementCd" '開設銘柄決差区分
                parm(17) = "taxCondCd" '課税条件コード
                parm(18) = "accountCd" '口座コード
                parm(19) = "commissionKbn" '手数料コース区分コード
                parm(20) = "commissionCourseName" '手数料コース区分名称
                parm(21) = "excessFlg" '信用上限警告確認チェック
                parm(22) = "dispMessage" '信用上限警告メッセージ
                parm(23) = "orderSequence" '発注順序
                parm(24) = "BV_SessionID" 'セッションID
                parm(25) = "BV_EngineID" 'エンジンID
                parm(26) = "eventType"
                parm(27) = "type"
                parm(28) = "sub_type"
                parm(29) = "local"

                ' 29 matches the last index set, local. The session and event names occupy slots
                ' 24 to 29.
                parmcount = 29

                fncMakeSendParm = fncGetSendParm(data)
            ' The first two-pass case. The thirteen underscore page names are loaded and encoded
            ' first, then parm is refilled with the screen's own fields.
            Case 1120
                '一括売　合成データ

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                ' parmcount must be 13 before the first call, so only the page names reach
                ' fncGetSendParmx.
                parmcount = 13

                ' The first pass must finish before parm is refilled below, because the refill
                ' overwrites these same slots.
                dataTmp1 = fncGetSendParmx(data)

                ' The refill starts again at index 1 and replaces the page names. The second list
                ' has 25 entries, more than 13, so no page name is left inside the new range.
                parm(1) = "insider_err_kbn" 'チェック表示
                parm(2) = "_ActionID"
                parm(3) = "exchange_code"
                parm(4) = "mkt_cd"
                parm(5) = "exchange_code_temp"
                parm(6) = "market"

                parm(7) = "market_price_kbn"
                parm(8) = "stock_sec_code_mul"
                parm(9) = "quantity"
                parm(10) = "buy_sell"
                parm(11) = "stock_sec_code"
                parm(12) = "sasinari_kbn"
                parm(13) = "in_sasinari_kbn"
                parm(14) = "price"
                parm(15) = "input_price"
                parm(16) = "sasinari_condition"
                parm(17) = "limit"
                parm(18) = "hitokutei_trade_kbn"
                parm(19) = "payment_kbn"
                parm(20) = "cg_tax_kbn"
                parm(21) = "random_key"
                parm(22) = "page_flag"
                parm(23) = "display_mode"
                parm(24) = "BE_WSTM4080" '使用不能説明
                parm(25) = "BE_WSTM1000" '取引目的

                ' parmcount is raised from 13 to 25, so the second call covers the whole refilled
                ' list.
                parmcount = 25

                ' Same data string, second list. The two passes differ only in the names loaded
                ' and the helper called.
                dataTmp2 = fncGetSendParm(data)

                ' The join always inserts one ampersand between the two parts. For example, parts
                ' "p" and "q" give "p&q". If the first part were empty, the result would start
                ' with "&".
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Seven names for fncGetSendParm4, beginning with the same WINID_ name as Case 1030
            ' but continuing with Agree, GUID and order amounts instead of the price-refresh
            ' fields.
            Case 1130

                '単価・株数の自動計算設定
                parm(1) = "WINID_MEMBERS_TRADE_KABUBUY"
                parm(2) = "Agree"
                parm(3) = "GUID"
                parm(4) = "StockCode"
                parm(5) = "Market"
                parm(6) = "Amount"
                parm(7) = "PriceCondition"

                parmcount = 7

                fncMakeSendParm = fncGetSendParm4(data)
            ' Correction and cancel list with 25 names. orderNo and corrCancelKbn come first, then
            ' the order fields shared with Case 1100 up to accountCd, then lstType and the session
            ' block. The insider and commission fields are not included.
            Case 1200 'day trading next day deal difference check
                '差益抽出
                parm(1) = "orderNo" 'フォーム値
                parm(2) = "corrCancelKbn" 'フォーム値
                parm(3) = "tradeType" '取引区分
                parm(4) = "dscrCd" '銘柄コード
                parm(5) = "dscrNm" '銘柄名
                parm(6) = "marketCd" '市場コード
                parm(7) = "execCondCd" '執行条件
                parm(8) = "orderValue" '発注株数
                parm(9) = "marketOrderKbn" '成行市場区分
                parm(10) = "marketOrderPrice" '成行値段
                parm(11) = "stopOrderType" '逆指値チェックフラグ
                parm(12) = "stopCondPrice" '逆指値条件不成立時値段
                parm(13) = "stopCondKbn" '逆指値条件不成立時区分
                parm(14) = "stopOrderKbn" '現在値逆指値区分
                parm(15) = "stopPrice" '逆指値発動値段
                parm(16) = "settlementCd" '決差銘柄区分
                parm(17) = "taxCondCd" '課税条件コード
                parm(18) = "accountCd" '口座コード
                parm(19) = "lstType" '呼び出し種別
                parm(20) = "BV_SessionID" 'セッションID
                parm(21) = "BV_EngineID" 'エンジンID
                parm(22) = "eventType"
                parm(23) = "type"
                parm(24) = "sub_type"
                parm(25) = "local"

                ' 25 here ends the list at local. Any slots above 25 left over from a longer
                ' earlier list fall outside it.
                parmcount = 25

                fncMakeSendParm = fncGetSendParm(data)

            ' A two-name list, orderNo and commitFlg, sent through fncGetSendParm.
            Case 1210
                parm(1) = "orderNo" 'フォーム値
                parm(2) = "commitFlg" 'フォーム値
                parmcount = 2

                fncMakeSendParm = fncGetSendParm(data)

            ' Two-pass case whose second list holds only 12 names. After the refill, parm(13)
            ' still holds _ReturnPageInfo from the first pass, but parmcount 12 keeps it out of
            ' the second list.
            Case 1220 'day trading next day deal difference check

                '差益抽出　合成データ

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                ' Encodes the thirteen page names before they are overwritten below.
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "ec_order_no" '約定照会番号
                parm(2) = "torihiki_kbn" '取引区分
                parm(3) = "exec_order" '発注連番
                parm(4) = "stock_sec_code_mul" '銘柄
                parm(5) = "exchange_code_temp" '市場

                parm(6) = "official_jpn_comp_name" '銘柄
                parm(7) = "key_market_cd" '取引所
                parm(8) = "dom_ex_mkr" '市場
                parm(9) = "BE_WSTM4105" '取引目的
                parm(10) = "sec_id"

                parm(11) = "_ActionID"
                parm(12) = "specific_account_kbn"

                ' The count must drop to 12 here. Leaving it at 13 would pull the leftover
                ' _ReturnPageInfo into the second list.
                parmcount = 12

                dataTmp2 = fncGetSendParm(data)
                ' Joins the page part and the order part with one ampersand, in the same way as
                ' the other two-pass cases.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Two names, a WINID_ edit-window name and GUID, go through fncGetSendParm4. Slots 3
            ' onward are ignored because parmcount is 2.
            Case 1230
                'sasinari_condition test
                parm(1) = "WINID_MEMBERS_TRADE_KABUEDIT"
                parm(2) = "GUID"
                parmcount = 2

                fncMakeSendParm = fncGetSendParm4(data)

            ' Same sixteen names as Case 1000, in the same order, handled by the same helper.
            ' Editing one list does not change the other, because each Case writes its own copy.
            Case 2000

                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "hiddenMarketCd" '市場コード
                parm(4) = "marketNm" '市場名
                parm(5) = "stopOrderType" '逆指値チェックフラグ
                parm(6) = "newStopOrderType"
                parm(7) = "priceFlag"
                parm(8) = "marketExecCond" '成行条件
                parm(9) = "waitExecCond" '待機条件
                parm(10) = "BV_SessionID" 'セッションID
                parm(11) = "BV_EngineID" 'エンジンID
                parm(12) = "type" 'type
                parm(13) = "sub_type" 'sub_type
                parm(14) = "local" 'local
                parm(15) = "eventType"
                parm(16) = "orderSequence" 'orderSequence
                parmcount = 16

                fncMakeSendParm = fncGetSendParm(data)
            ' Same three names as Case 1010.
            Case 2010 ' Kanri test
                '差益抽出
                parm(1) = "commitFlg" 'フォーム値
                parm(2) = "dscrCD" '銘柄コード
                parm(3) = "conditionKbn" 'フォーム値
                parmcount = 3

                fncMakeSendParm = fncGetSendParm(data)
            ' Same single name as Case 1020.
            Case 2020
                '特定口座選択
                parm(1) = "WZX_ENV_LOGIN_TUSK_RYUSHU_ID"
                parmcount = 1

                fncMakeSendParm = fncGetSendParm(data)
            ' Seven names for fncGetSendParm4. They match Case 1030 except for the first WINID_
            ' name and the last slot, which holds LastPrice instead of PriceRefresh.
            Case 2030
                parm(1) = "WINID_MEMBERS_TRADE_MARGINNEW"
                parm(2) = "PriceCondition412"
                parm(3) = "StockCode"
                parm(4) = "Market"
                parm(5) = "AmountUnit"
                parm(6) = "StockName"
                parm(7) = "LastPrice"

                parmcount = 7

                fncMakeSendParm = fncGetSendParm4(data)
            ' Margin order entry list with 31 names. It starts with sonarTradeType, then follows
            ' the order fields of Case 1100. Settlement and tax codes are replaced by marginType,
            ' maturityType and maturityNm.
            Case 2100
                parm(1) = "sonarTradeType"
                parm(2) = "tradeType" '取引区分
                parm(3) = "dscrCd" '銘柄コード
                parm(4) = "dscrNm" '銘柄名
                parm(5) = "marketCd" '市場コード
                parm(6) = "execCondCd" '執行条件
                parm(7) = "orderValue" '発注株数
                parm(8) = "marketOrderKbn" '成行市場区分
                parm(9) = "marketOrderPrice" '成行値段
                parm(10) = "stopOrderType" '逆指値チェックフラグ
                parm(11) = "stopCondPrice" '逆指値条件不成立時値段
                parm(12) = "stopCondKbn" '逆指値条件不成立時区分
                parm(13) = "stopOrderKbn" '現在値逆指値区分
                parm(14) = "stopPrice" '逆指値発動値段
                parm(15) = "insiderKbn" 'インサイダー情報確認区分
                parm(16) = "insiderReason" 'インサイダー情報確認理由
                parm(17) = "marginType" '信用取引区分
                parm(18) = "maturityType" '弁済期日種別
                parm(19) = "maturityNm" '弁済期日名称
                parm(20) = "accountCd" '口座区分
                parm(21) = "commissionKbn" '手数料コース区分コード
                parm(22) = "commissionCourseName" '手数料コース区分名称
                parm(23) = "excessFlg" '信用上限警告確認チェック
                parm(24) = "dispMessage" '信用上限警告メッセージ
                parm(25) = "orderSequence" '発注順序
                parm(26) = "BV_SessionID" 'セッションID
                parm(27) = "BV_EngineID" 'エンジンID
                parm(28) = "eventType"
                parm(29) = "type"
                parm(30) = "sub_type"
                parm(31) = "local"

                ' The count of 31 covers sonarTradeType at index 1, which pushes every later name
                ' up one position relative to the cash list.
                parmcount = 31

                fncMakeSendParm = fncGetSendParm(data)
            ' Two-pass case: thirteen page names, then 26 screen fields.
            Case 2120

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                ' Run while parmcount is 13, before the refill below replaces slots 1 to 13.
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "_ActionID"
                parm(2) = "page_flg"
                parm(3) = "buy_sell"
                parm(4) = "hitokutei_trade_kbn"
                parm(5) = "random_key"
                parm(6) = "stock_sec_code_mul"
                parm(7) = "stock_sec_code"
                parm(8) = "exchange_code"
                parm(9) = "sasinari_kbn"
                parm(10) = "in_sasinari_kbn"
                parm(11) = "sasinari_condition"
                parm(12) = "quantity"
                parm(13) = "input_quantity"
                parm(14) = "price"
                parm(15) = "input_price"
                parm(16) = "limit"
                parm(17) = "limit_in"
                parm(18) = "selected_limit_in"
                parm(19) = "market"
                ' exchange_code already appears at index 8. Both copies are within parmcount, so
                ' the list passed on holds that name twice.
                parm(20) = "exchange_code"
                parm(21) = "ukew_hoho"
                parm(22) = "insider_err_kbn"
                parm(23) = "BE_WSTM4080" '使用不能説明
                parm(24) = "BE_WSTM1020"
                parm(25) = "specific_account_kbn"
                parm(26) = "payment_limit"

                ' 26 covers both exchange_code entries and ends at payment_limit.
                parmcount = 26

                dataTmp2 = fncGetSendParm(data)

                ' Page part and screen part, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Six names for fncGetSendParm4: the WINID_ window name, GUID, code, market, amount
            ' and price condition.
            Case 2130
                'sasinari_condition test
                parm(1) = "WINID_MEMBERS_TRADE_MARGINNEW"
                parm(2) = "GUID"
                parm(3) = "StockCode"
                parm(4) = "Market"
                parm(5) = "Amount"
                parm(6) = "PriceCondition"

                parmcount = 6

                fncMakeSendParm = fncGetSendParm4(data)
            ' Margin correction list with 28 names. orderNo and corrCancelKbn lead, followed by
            ' sonarTradeType and the order fields, the margin and maturity fields with
            ' marginTypeNm, then lstType and the session block.
            Case 2200
                '信用新規訂正
                parm(1) = "orderNo" 'フォーム値
                parm(2) = "corrCancelKbn" 'フォーム値
                parm(3) = "sonarTradeType"
                parm(4) = "tradeType" '取引区分
                parm(5) = "dscrCd" '銘柄コード
                parm(6) = "dscrNm" '銘柄名
                parm(7) = "marketCd" '市場コード
                parm(8) = "execCondCd" '執行条件
                parm(9) = "orderValue" '発注株数
                parm(10) = "marketOrderKbn" '成行市場区分
                parm(11) = "marketOrderPrice" '成行値段
                parm(12) = "stopOrderType" '逆指値チェックフラグ
                parm(13) = "stopCondPrice" '逆指値条件不成立時値段
                parm(14) = "stopCondKbn" '逆指値条件不成立時区分
                parm(15) = "stopOrderKbn" '現在値逆指値区分
                parm(16) = "stopPrice" '逆指値発動値段
                parm(17) = "marginType"
                parm(18) = "maturityType"
                parm(19) = "maturityNm"
                parm(20) = "accountCd"
                parm(21) = "marginTypeNm"
                parm(22) = "lstType"
                parm(23) = "BV_SessionID" 'セッションID
                parm(24) = "BV_EngineID" 'エンジンID
                parm(25) = "eventType"
                parm(26) = "type"
                parm(27) = "sub_type"
                parm(28) = "local"

                ' Ends at local, which is index 28.
                parmcount = 28

                fncMakeSendParm = fncGetSendParm(data)
            ' Two names for fncGetSendParm4: a WINID_ edit name and GUID.
            Case 2230
                parm(1) = "WINID_MEMBERS_TRADE_MARGINEDIT"
                parm(2) = "GUID"
                parmcount = 2

                fncMakeSendParm = fncGetSendParm4(data)
            ' Entry list with 20 names. orderSequence is written last at index 20, after local.
            ' Case 21000 loads the first 19 of these without eventType.
            Case 3000
                '信用新規
                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "hiddenMarketCd" '市場コード
                parm(4) = "marketNm" '市場名
                parm(5) = "stopOrderType" '逆指値チェックフラグ
                parm(6) = "tradeType"
                parm(7) = "accountCd"
                parm(8) = "stockValue"
                parm(9) = "orderWaitValue"
                parm(10) = "newStopOrderType"
                parm(11) = "priceFlag"
                parm(12) = "marketExecCond" '成行条件
                parm(13) = "waitExecCond" '待機条件
                parm(14) = "BV_SessionID" 'セッションID
                parm(15) = "BV_EngineID" 'エンジンID
                parm(16) = "eventType"
                parm(17) = "type"
                parm(18) = "sub_type"
                parm(19) = "local"

                parm(20) = "orderSequence"

                ' 20 includes orderSequence, which sits after the session block.
                parmcount = 20

                fncMakeSendParm = fncGetSendParm(data)
            ' Confirm step with five names: commitFlg, symbol code, then three classification
            ' fields.
            Case 3010
                '新規（買建）
                parm(1) = "commitFlg" 'フォーム値
                parm(2) = "dscrCD" '銘柄コード
                parm(3) = "spAccKbn" '特定口座選択区分パスワード
                parm(4) = "subGuarantyKbn" '委託保証金代用証券区分
                parm(5) = "conditionKbn" '信用取引貸借区分
                parmcount = 5

                fncMakeSendParm = fncGetSendParm(data)
            ' Two-pass case: thirteen page names through fncGetSendParmx, then 14 screen fields
            ' through fncGetSendParm.
            Case 3020

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                dataTmp1 = fncGetSendParmx(data)

                ' Refilling from index 1 replaces all thirteen page names, because this list, at
                ' 14 entries, is longer.
                parm(1) = "buy_sell" 'チェック表示
                parm(2) = "_ActionID"
                parm(3) = "random_key"
                parm(4) = "page_flag"
                parm(5) = "stock_sec_code_mul"
                parm(6) = "stock_sec_code"
                parm(7) = "limit"
                parm(8) = "cg_tax_kbn"
                parm(9) = "ukew_hoho"
                parm(10) = "BE_WSTM4080" '使用不能説明
                parm(11) = "display_mode"
                parm(12) = "sec_name"
                parm(13) = "exchange_code_temp_2"
                parm(14) = "BE_WSTM4050"

                ' 14 ends the second list at BE_WSTM4050.
                parmcount = 14

                dataTmp2 = fncGetSendParm(data)

                ' Results of both passes, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Six names for fncGetSendParm4, including Payment and PriceRefresh. No Market name is
            ' in this list.
            Case 3030
                parm(1) = "WINID_MEMBERS_TRADE_KABUSELL"
                parm(2) = "PriceCondition412"
                parm(3) = "Payment"
                parm(4) = "StockCode"
                parm(5) = "StockName"
                parm(6) = "PriceRefresh"

                parmcount = 6

                fncMakeSendParm = fncGetSendParm4(data)
            ' The same 29 names as Case 1100, in the same order, sent through fncGetSendParm.
            Case 3100
                parm(1) = "tradeType" '取引区分
                parm(2) = "dscrCd" '銘柄コード
                parm(3) = "dscrNm" '銘柄名
                parm(4) = "marketCd" '市場コード
                parm(5) = "execCondCd" '執行条件
                parm(6) = "orderValue" '発注株数
                parm(7) = "marketOrderKbn" '成行市場区分
                parm(8) = "marketOrderPrice" '成行値段
                parm(9) = "stopOrderType" '逆指値チェックフラグ
                parm(10) = "stopCondPrice" '逆指値条件不成立時値段
                parm(11) = "stopCondKbn" '逆指値条件不成立時区分
                parm(12) = "stopOrderKbn" '現在値逆指値区分
                parm(13) = "stopPrice" '逆指値発動値段
                parm(14) = "insiderKbn" 'インサイダー情報確認区分
                parm(15) = "insiderReason" 'インサイダー情報確認理由
                parm(16) = "settlementCd" '開設銘柄決差区分
                parm(17) = "taxCondCd" '課税条件コード
                parm(18) = "accountCd" '口座コード
                parm(19) = "commissionKbn" '手数料コース区分コード
                parm(20) = "commissionCourseName" '手数料コース区分名称
                parm(21) = "excessFlg" '信用上限警告確認チェック
                parm(22) = "dispMessage" '信用上限警告メッセージ
                parm(23) = "orderSequence" '発注順序
                parm(24) = "BV_SessionID" 'セッションID
                parm(25) = "BV_EngineID" 'エンジンID
                parm(26) = "eventType"
                parm(27) = "type"
                parm(28) = "sub_type"
                parm(29) = "local"

                parmcount = 29

                fncMakeSendParm = fncGetSendParm(data)
            ' Two-pass case with 27 names in the second list. It matches the second list of Case
            ' 1120 except that selected_limit_in and limit_in are added after limit, which shifts
            ' every later name up by two.
            Case 3120

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13

                ' The page part is encoded while slots 1 to 13 still hold the underscore names.
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "insider_err_kbn" 'チェック表示
                parm(2) = "_ActionID"
                parm(3) = "exchange_code"
                parm(4) = "mkt_cd"
                parm(5) = "exchange_code_temp"
                parm(6) = "market"
                parm(7) = "market_price_kbn"
                parm(8) = "stock_sec_code_mul"
                parm(9) = "quantity"
                parm(10) = "buy_sell"
                parm(11) = "stock_sec_code"
                parm(12) = "sasinari_kbn"
                parm(13) = "in_sasinari_kbn"
                parm(14) = "price"
                parm(15) = "input_price"
                parm(16) = "sasinari_condition"
                parm(17) = "limit"
                parm(18) = "selected_limit_in"
                parm(19) = "limit_in"
                parm(20) = "hitokutei_trade_kbn"
                parm(21) = "payment_kbn"
                parm(22) = "cg_tax_kbn"
                parm(23) = "random_key"
                parm(24) = "page_flag"
                parm(25) = "display_mode"
                parm(26) = "BE_WSTM4080" '使用不能説明
                parm(27) = "BE_WSTM1000" '取引目的

                ' 27, two more than the 25 of Case 1120 because of the two limit fields.
                parmcount = 27

                dataTmp2 = fncGetSendParm(data)

                ' The joined result has the page fields before the ampersand and the screen fields
                ' after it.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Same six-name shape as Case 2130, with a different WINID_ name.
            Case 3130
                parm(1) = "WINID_MEMBERS_TRADE_KABUSELL"
                parm(2) = "GUID"
                parm(3) = "StockCode"
                parm(4) = "Market"
                parm(5) = "Amount"
                parm(6) = "PriceCondition"

                parmcount = 6

                fncMakeSendParm = fncGetSendParm4(data)
            ' A single name for fncGetSendParm4. parmcount 1 makes this a one-entry list whatever
            ' remains in higher slots.
            Case 3530
                parm(1) = "WINID_MEMBERS_TRADE_KABUSELL"

                parmcount = 1

                fncMakeSendParm = fncGetSendParm4(data)
            ' Repayment entry list with 23 names, including repayCnt. orderSequence is written
            ' last at index 23. Case 22000 loads the same names without eventType and
            ' orderSequence.
            Case 4000
                '信用返済
                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "marketCd" '市場コード
                parm(4) = "marketNm" '市場コード
                parm(5) = "stopOrderType" '逆指値チェックフラグ
                parm(6) = "tradeType" '取引区分
                parm(7) = "accountCd" '口座区分
                parm(8) = "marginType" '信用取引区分
                parm(9) = "marginTypeNm" '信用取引区分
                parm(10) = "maturityType" '弁済期日種別
                parm(11) = "maturityNm" '弁済期日種別
                parm(12) = "newStopOrderType" '逆指値チェックフラグ
                parm(13) = "priceFlag" ' 値段区分
                parm(14) = "marketExecCond" ' 成行条件
                parm(15) = "waitExecCond" ' 待機条件
                parm(16) = "repayCnt" '返済建玉件数
                parm(17) = "BV_SessionID" 'セッションID
                parm(18) = "BV_EngineID" 'エンジンID
                parm(19) = "eventType"
                parm(20) = "type"
                parm(21) = "sub_type"
                parm(22) = "local"

                parm(23) = "orderSequence" ' 発注順序

                ' 23 covers orderSequence after the session block.
                parmcount = 23

                fncMakeSendParm = fncGetSendParm(data)
            ' Confirm step with seven names. Cases 5010 and 6010 load the same seven names in the
            ' same order.
            Case 4010
                parm(1) = "commitFlg" 'フォーム値
                parm(2) = "dscrCD" '銘柄コード
                parm(3) = "refundKbn" '返済区分
                parm(4) = "spAccKbn" '特定口座選択区分パスワード
                parm(5) = "marketCD" '市場コード
                parm(6) = "methodKbn" '返済方法区分
                parm(7) = "conditionKbn" '信用取引貸借区分

                parmcount = 7

                fncMakeSendParm = fncGetSendParm(data)
            ' Two-pass case: thirteen page names, then 15 screen fields ending with _ActionID and
            ' pageFlg.
            Case 4020
                '信用返済

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                ' Must run before the refill below overwrites slots 1 to 13.
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "stock_sec_code"
                parm(2) = "stock_sec_code_mul"
                parm(3) = "open_trade_kbn"
                parm(4) = "open_market"
                parm(5) = "exchange_code"
                parm(6) = "mkt_cd"
                parm(7) = "payment_limit"
                parm(8) = "b_s_unit"
                parm(9) = "specific_account_kbn"

                parm(10) = "request_type"
                parm(11) = "BE_WTRM1100"
                parm(12) = "BE_WSTM4050" 'sasinari_kbn
                parm(13) = "BE_WSTM4080" '使用不能説明
                parm(14) = "_ActionID"
                parm(15) = "pageFlg"

                ' 15 covers the whole refill, so none of the page names are left in range.
                parmcount = 15
                dataTmp2 = fncGetSendParm(data)

                ' Page part and repayment part, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Single pass with six tmp_ names. The same six names also appear in the second list
            ' of Case 4120.
            Case 4022
                '返済手仕舞入力情報

                parm(1) = "tmp_open_contract_key" '約定一覧データ建玉番号
                parm(2) = "tmp_open_trade_date" '約定一覧データ
                parm(3) = "tmp_open_price" '約定一覧データ
                parm(4) = "tmp_cont_position" '約定一覧データ
                parm(5) = "tmp_unactual_quantity" '約定一覧データ
                parm(6) = "tmp_org_new_trade_date" '約定一覧データ

                parmcount = 6

                fncMakeSendParm = fncGetSendParm(data)
            ' Five names for fncGetSendParm4. No Market name is included, in the same way as Case
            ' 3030.
            Case 4030
                'sasinari_condition test
                parm(1) = "WINID_MEMBERS_TRADE_MARGINPAYMENT"
                parm(2) = "PriceCondition412"
                parm(3) = "StockCode"
                parm(4) = "StockName"
                parm(5) = "LastPrice"

                parmcount = 5

                fncMakeSendParm = fncGetSendParm4(data)
            ' Repayment order list with 33 names. parm(2) is written twice, and the later
            ' tradeType replaces tradeTypeNm, so tradeTypeNm is not in the final list.
            Case 4100
                parm(1) = "sonarTradeType" 'チェック表示
                parm(2) = "tradeTypeNm" '取引区分
                parm(2) = "tradeType" '取引区分
                parm(3) = "dscrCd" '銘柄コード
                parm(4) = "dscrNm" '銘柄名
                parm(5) = "marketCd" '市場コード
                parm(6) = "execCondCd" '執行条件
                parm(7) = "orderValue" '発注株数
                parm(8) = "marketOrderKbn" '成行市場区分
                parm(9) = "marketOrderPrice" '成行値段
                parm(10) = "stopOrderType" '逆指値チェックフラグ
                parm(11) = "stopCondPrice" '逆指値条件不成立時値段
                parm(12) = "stopCondKbn" '逆指値条件不成立時区分
                parm(13) = "stopOrderKbn" '現在値逆指値区分
                parm(14) = "stopPrice" '逆指値発動値段
                parm(15) = "insiderKbn" 'インサイダー情報確認区分
                parm(16) = "insiderReason" 'インサイダー情報確認理由
                parm(17) = "marginType" '信用取引区分
                parm(18) = "marginTypeNm" '信用取引区分
                parm(19) = "maturityType" '弁済期日種別
                parm(20) = "maturityNm" '弁済期日名称
                parm(21) = "accountCd" '口座区分
                parm(22) = "commissionKbn" '手数料コース区分コード
                parm(23) = "commissionCourseName" '手数料コース区分名称
                parm(24) = "excessFlg" '信用上限警告確認チェック
                parm(25) = "dispMessage" '信用上限警告メッセージ
                parm(26) = "repayCnt" '返済建玉件数
                parm(27) = "orderSequence" '発注順序
                parm(28) = "BV_SessionID" 'セッションID
                parm(29) = "BV_EngineID" 'エンジンID
                parm(30) = "eventType"
                parm(31) = "type"
                parm(32) = "sub_type"
                parm(33) = "local"

                ' 33 reaches local. The double write at index 2 does not change the count, because
                ' each slot holds one name.
                parmcount = 33

                fncMakeSendParm = fncGetSendParm(data)
            ' Two-pass case with the longest second list among the two-pass cases: 38 names,
            ' ending with seven tmp_ names.
            Case 4120

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                ' The page part is encoded before the 38-name refill reuses slots 1 to 13.
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "stock_sec_code"
                parm(2) = "stock_sec_code_mul"
                parm(3) = "open_trade_kbn"
                parm(4) = "open_market"
                parm(5) = "exchange_code"
                parm(6) = "mkt_cd"
                parm(7) = "payment_limit"
                parm(8) = "b_s_unit"
                parm(9) = "specific_account_kbn"
                parm(10) = "official_jpn_comp_name"
                parm(11) = "dom_ex_mkr"
                parm(12) = "quantity_unit_kbn"
                parm(13) = "_ActionID"
                parm(14) = "pageFlg"
                parm(15) = "BE_WTRM1100"
                parm(16) = "BE_WSTM4050"
                parm(17) = "BE_WSTM4080"
                parm(18) = "BE_WSTM1060"
                '発注後全面エラー回避
                parm(19) = "quantity_total" '数量合計
                parm(20) = "in_sasinari_kbn"
                parm(21) = "input_price" '成行条件・値比較発動値段
                parm(22) = "price" '注文値段
                parm(23) = "sasinari_kbn" '成行条件

                parm(24) = "sasinari_condition" '成行条件
                parm(25) = "selected_limit_in"
                parm(26) = "limit_in"

                parm(27) = "limit" '逆指値
                parm(28) = "random_key"
                ' selected_limit_in is also at index 25, so the list holds that name twice.
                parm(29) = "selected_limit_in"
                parm(30) = "insider_err_kbn"
                parm(31) = "request_type" '規制取引用

                '建玉返済後、戻らないバグ修正
                parm(32) = "tmp_open_contract_key" '約定一覧データ建玉番号
                parm(33) = "tmp_open_trade_date" '約定一覧データ
                parm(34) = "tmp_open_price" '約定一覧データ
                parm(35) = "tmp_cont_position" '約定一覧データ
                parm(36) = "tmp_unactual_quantity" '約定一覧データ
                parm(37) = "tmp_quantity" '約定一覧データ

                '訂正用フラグの追加
                parm(38) = "tmp_org_new_trade_date" '約定一覧データ

                ' 38 takes in the whole tmp_ block from index 32. A smaller count would drop those
                ' names from the request.
                parmcount = 38

                dataTmp2 = fncGetSendParm(data)

                ' Page part and repayment part, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Six names for fncGetSendParm4, the same shape as Cases 2130 and 3130 with a
            ' different WINID_ name.
            Case 4130
                parm(1) = "WINID_MEMBERS_TRADE_MARGINPAYMENT"
                parm(2) = "GUID"
                parm(3) = "StockCode"
                parm(4) = "Market"
                parm(5) = "Amount"
                parm(6) = "PriceCondition"

                parmcount = 6

                fncMakeSendParm = fncGetSendParm4(data)
            ' A one-name list, the WINID_ name only, sent through fncGetSendParm4.
            Case 4530
                parm(1) = "WINID_MEMBERS_TRADE_MARGINPAYMENT"

                parmcount = 1

                fncMakeSendParm = fncGetSendParm4(data)
            ' Entry list with 17 names, including quotAccountCd and receiptCnt. Case 23000 loads
            ' the same names without eventType.
            Case 5000
                '現引
                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "marketCd" '市場コード
                parm(4) = "marketNm" '銘柄名
                parm(5) = "tradeType" '市場コード
                parm(6) = "quotAccountCd" '市場コード
                parm(7) = "marginType" '信用取引区分
                parm(8) = "marginTypeNm" '信用取引区分
                parm(9) = "maturityType" '弁済期日種別
                parm(10) = "maturityNm" '弁済期日種別
                parm(11) = "receiptCnt" 'フォーム値＠ReceiptCnt

                parm(12) = "BV_SessionID" 'セッションID
                parm(13) = "BV_EngineID" 'エンジンID
                parm(14) = "eventType"
                parm(15) = "type"
                parm(16) = "sub_type"
                parm(17) = "local"

                ' 17 ends at local. eventType sits at index 14 within the session block.
                parmcount = 17

                fncMakeSendParm = fncGetSendParm(data)
            ' Seven names, the same list and order as Case 4010.
            Case 5010
                '現引（買戻）
                parm(1) = "commitFlg" 'フォーム値
                parm(2) = "dscrCD" 'フォーム値＠DscrCd
                parm(3) = "refundKbn"
                parm(4) = "spAccKbn" 'フォーム値＠SpAccKbn
                parm(5) = "marketCD"
                parm(6) = "methodKbn"
                parm(7) = "conditionKbn"
                parmcount = 7

                fncMakeSendParm = fncGetSendParm(data)
            ' Two-pass case: thirteen page names, then 19 fields describing the open position,
            ' ending with BE_WTRM1100. Case 6020 loads the same two lists.
            Case 5020

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "stock_sec_code"
                parm(2) = "_ActionID"
                parm(3) = "stock_sec_code_mul"
                parm(4) = "exchange_code"
                parm(5) = "open_trade_kbn"
                parm(6) = "market"
                parm(7) = "settlement_id"
                parm(8) = "specific_account_kbn"
                parm(9) = "open_market"
                parm(10) = "payment_limit"
                parm(11) = "request_type"
                parm(12) = "open_trade_date" 'フォーム値＠OpenTradeDate
                parm(13) = "open_price" 'フォーム値＠OpenPrice
                parm(14) = "cont_position" 'フォーム値＠ContPosition
                parm(15) = "unactual_quantity" 'フォーム値＠UnactualQuantity
                parm(16) = "b_s_unit" 'フォーム値＠BSUnit
                parm(17) = "open_contract_key" 'フォーム値＠OpenContractKey
                parm(18) = "org_new_trade_date" 'フォーム値＠NewTrandeDate
                parm(19) = "BE_WTRM1100"

                ' 19 covers every refilled slot, so no page name stays in range.
                parmcount = 19

                dataTmp2 = fncGetSendParm(data)

                ' Page part and position part, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2
            ' Order list with 20 names. orderValue is written to parm(6) after parm(12), but order
            ' in the array follows the index, so orderValue sits between marketCd and marginType.
            ' Case 6100 does the same.
            Case 5100
                parm(1) = "sonarTradeType"
                parm(2) = "tradeType" 'フォーム値＠SonarTradeType
                parm(3) = "dscrCd" '銘柄コード
                parm(4) = "dscrNm" '銘柄名
                parm(5) = "marketCd" '市場コード
                parm(7) = "marginType" 'フォーム値＠MarginType
                parm(8) = "marginTypeNm" 'フォーム値＠MarginTypeNm
                parm(9) = "maturityType" 'フォーム値＠MaturityType
                parm(10) = "maturityNm" 'フォーム値＠MaturityNm
                parm(11) = "taxCondCd" 'フォーム値＠TaxCondCd
                parm(12) = "accountCd" 'フォーム値＠AccountCd
                parm(6) = "orderValue"
                parm(13) = "orderCnt" '発注銘柄数
                parm(14) = "orderSequence" '発注順序
                parm(15) = "BV_SessionID" 'セッションID
                parm(16) = "BV_EngineID" 'エンジンID
                parm(17) = "eventType"
                parm(18) = "type"
                parm(19) = "sub_type"
                parm(20) = "local"

                ' parmcount 20 is correct only because slot 6 is filled further down. Dropping
                ' that assignment would leave whatever an earlier call put in parm(6).
                parmcount = 20

                fncMakeSendParm = fncGetSendParm(data)
            ' Two-pass case: thirteen page names, then 23 position fields. Case 6120 loads the
            ' same lists.
            Case 5120

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "official_jpn_comp_name"
                parm(2) = "stock_sec_code"
                parm(3) = "stock_sec_code_mul"
                parm(4) = "exchange_code"
                parm(5) = "market"
                parm(6) = "quantity"
                parm(7) = "open_market"
                parm(8) = "payment_limit"
                parm(9) = "open_trade_kbn"
                parm(10) = "open_price"
                parm(11) = "hitokutei_trade_kbn"
                parm(12) = "quantity_unit_kbn"
                parm(13) = "open_trade_date"
                parm(14) = "settlement_id"
                parm(15) = "request_type"
                parm(16) = "random_key"
                parm(17) = "specific_account_kbn"
                parm(18) = "dom_ex_mkr"
                parm(19) = "open_contract_key"
                parm(20) = "_ActionID"
                parm(21) = "org_new_trade_date"
                parm(22) = "BE_WTRM1100"
                parm(23) = "BE_WSTM1040"

                ' 23 ends the second list at BE_WSTM1040.
                parmcount = 23

                dataTmp2 = fncGetSendParm(data)

                ' Page part and position part, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2
            ' GUID is the only name, and it goes through fncGetSendParm4.
            Case 5130
                'sasinari_condition test
                parm(1) = "GUID"
                parmcount = 1

                fncMakeSendParm = fncGetSendParm4(data)

            ' Same shape as Case 5000, with deliveryCnt at index 11 in place of receiptCnt. Case
            ' 24000 loads the same list without eventType.
            Case 6000
                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "marketCd" '市場コード
                parm(4) = "marketNm"
                parm(5) = "tradeType"
                parm(6) = "quotAccountCd"
                parm(7) = "marginType" '信用取引区分
                parm(8) = "marginTypeNm" '信用取引区分
                parm(9) = "maturityType" '弁済期日種別
                parm(10) = "maturityNm" '弁済期日種別
                parm(11) = "deliveryCnt"

                parm(12) = "BV_SessionID" 'セッションID
                parm(13) = "BV_EngineID" 'エンジンID
                parm(14) = "eventType"
                parm(15) = "type"
                parm(16) = "sub_type"
                parm(17) = "local"

                parmcount = 17

                fncMakeSendParm = fncGetSendParm(data)
            ' Seven names, identical to Cases 4010 and 5010.
            Case 6010
                parm(1) = "commitFlg" 'フォーム値
                parm(2) = "dscrCD"
                parm(3) = "refundKbn"
                parm(4) = "spAccKbn"
                parm(5) = "marketCD"
                parm(6) = "methodKbn"
                parm(7) = "conditionKbn"
                parmcount = 7

                fncMakeSendParm = fncGetSendParm(data)
            ' Same two lists as Case 5020: thirteen page names, then 19 position fields.
            Case 6020

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                ' The first pass is encoded before the refill below replaces the page names.
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "stock_sec_code"
                parm(2) = "_ActionID"
                parm(3) = "stock_sec_code_mul"
                parm(4) = "exchange_code"
                parm(5) = "open_trade_kbn"
                parm(6) = "market"
                parm(7) = "settlement_id"
                parm(8) = "specific_account_kbn"
                parm(9) = "open_market"
                parm(10) = "payment_limit"
                parm(11) = "request_type"
                parm(12) = "open_trade_date"
                parm(13) = "open_price"
                parm(14) = "cont_position"
                parm(15) = "unactual_quantity"
                parm(16) = "b_s_unit"
                parm(17) = "open_contract_key"
                parm(18) = "org_new_trade_date"
                parm(19) = "BE_WTRM1100"

                parmcount = 19

                dataTmp2 = fncGetSendParm(data)

                ' One ampersand joins the two passes.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2
            ' Same 20 names as Case 5100, with orderValue again written to slot 6 out of sequence.
            Case 6100
                parm(1) = "sonarTradeType"
                parm(2) = "tradeType"
                parm(3) = "dscrCd" '銘柄コード
                parm(4) = "dscrNm" '銘柄名
                parm(5) = "marketCd" '市場コード
                parm(7) = "marginType"
                parm(8) = "marginTypeNm"
                parm(9) = "maturityType"
                parm(10) = "maturityNm"
                parm(11) = "taxCondCd"
                parm(12) = "accountCd"
                parm(6) = "orderValue"
                parm(13) = "orderCnt" '発注銘柄数
                parm(14) = "orderSequence" '発注順序
                parm(15) = "BV_SessionID" 'セッションID
                parm(16) = "BV_EngineID" 'エンジンID
                parm(17) = "eventType"
                parm(18) = "type"
                parm(19) = "sub_type"
                parm(20) = "local"

                parmcount = 20

                fncMakeSendParm = fncGetSendParm(data)
            ' Same two lists as Case 5120: thirteen page names, then 23 fields.
            Case 6120

                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13
                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "official_jpn_comp_name"
                parm(2) = "stock_sec_code"
                parm(3) = "stock_sec_code_mul"
                parm(4) = "exchange_code"
                parm(5) = "market"
                parm(6) = "quantity"
                parm(7) = "open_market"
                parm(8) = "payment_limit"
                parm(9) = "open_trade_kbn"
                parm(10) = "open_price"
                parm(11) = "hitokutei_trade_kbn"
                parm(12) = "quantity_unit_kbn"
                parm(13) = "open_trade_date"
                parm(14) = "settlement_id"
                parm(15) = "request_type"
                parm(16) = "random_key"
                parm(17) = "specific_account_kbn"
                parm(18) = "dom_ex_mkr"
                parm(19) = "open_contract_key"
                parm(20) = "_ActionID"
                parm(21) = "org_new_trade_date"
                parm(22) = "BE_WTRM1100"
                parm(23) = "BE_WSTM1040"

                parmcount = 23

                dataTmp2 = fncGetSendParm(data)

                ' Page part and position part, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2
            ' A single GUID name, handled by fncGetSendParm4 as in Case 5130.
            Case 6130
                parm(1) = "GUID"
                parmcount = 1

                fncMakeSendParm = fncGetSendParm4(data)
            ' Two names: commitFlg and conditionKbn.
            Case 7010
                parm(1) = "commitFlg" 'フォーム値
                parm(2) = "conditionKbn"

                parmcount = 2

                fncMakeSendParm = fncGetSendParm(data)
            ' Five names: dateTime, branch and account codes, channel and hash.
            Case 7020
                '  端末認証の為追加
                parm(1) = "dateTime"
                parm(2) = "branchCode"
                parm(3) = "accountCode"
                parm(4) = "channel"
                parm(5) = "hash"

                parmcount = 5

                fncMakeSendParm = fncGetSendParm(data)

            ' Two names, actionMethod and token. These same two names also open the lists of Cases
            ' 7120, 7222, 8020 and 8120.
            Case 7022
                '  ワンタイムパスワード追加の為、追加

                parm(1) = "actionMethod"
                parm(2) = "token"

                parmcount = 2

                fncMakeSendParm = fncGetSendParm(data)

            ' Fourteen names: actionMethod and token, then the product, side, quantity, execution,
            ' price, stop-trigger, expiry, commission and forced-registration fields.
            Case 7120
                parm(1) = "actionMethod" '処理方法(Java側から指定)
                parm(2) = "token" 'トークン（Java側から指定）

                parm(3) = "productCategory" '商品種別（Java側から指定）
                parm(4) = "productCode" '商品コード（Java側から指定）
                parm(5) = "buySellType" '売買区分（Java側から指定）
                parm(6) = "quantity" '数量
                parm(7) = "executionType" '執行条件（Java側から指定）
                parm(8) = "priceType" ' 値段区分（Java側から指定）
                parm(9) = "orderPrice" '注文値段（Java側から指定）
                parm(10) = "orderType" '逆指値チェックフラグ（呼出側から指定）
                parm(11) = "triggerPrice" '逆指値条件不成立時値段（Java側から指定。ない場合空）
                parm(12) = "expirationType" '逆指値条件不成立時区分（指定なし）
                parm(13) = "commissionChannel" '手数料コース区分（現物のときのみ必要）
                parm(14) = "forcedRegist" '注文の強制登録（指定なし）

                ' 14 ends the list at forcedRegist.
                parmcount = 14

                fncMakeSendParm = fncGetSendParm(data)

            ' Seventeen names for fncGetSendParm4: __kott, trade limits, dotted InsAndQuote
            ' instrument fields, flags and two effectiveDayViewModel dates. Case 8030 starts with
            ' the same fifteen names.
            Case 7030
                parm(1) = "__kott"
                parm(2) = "MarginRequirement"
                parm(3) = "OptionSellTradeLimit.Value"
                parm(4) = "OptionBuyTradeLimit.Value"
                parm(5) = "FutureTradeLimit.Value"
                parm(6) = "InsAndQuote.InstrumentDeriv.Symbol"
                parm(7) = "InsAndQuote.InstrumentDeriv.SymbolName"
                parm(8) = "InsAndQuote.InstrumentDeriv.SecurityType"
                parm(9) = "InsAndQuote.InstrumentDeriv.TradeEnd"
                parm(10) = "InsAndQuote.InstrumentDeriv.Exchange"
                parm(11) = "InsAndQuote.InstrumentDeriv.StandardTradeUnit"
                parm(12) = "InsAndQuote.InstrumentDeriv.PriceDecimalPointPosition"
                parm(13) = "NewOrPaymentFlag" '"NEW"
                parm(14) = "KabuStationLogoutExecEnable"


                parm(15) = "PosSumSideCode"

                parm(16) = "effectiveDayViewModel.EffectiveStartDay"
                parm(17) = "effectiveDayViewModel.EffectiveEndDay_Today"
                ' 17 reaches the second effectiveDayViewModel name.
                parmcount = 17

                fncMakeSendParm = fncGetSendParm4(data)
            ' Seven names for fncGetSendParm4, the same shape as Case 2030 with a different WINID_
            ' name.
            Case 7032
                parm(1) = "WINID_LIGHT_TRADE_FUTURESNEW"
                parm(2) = "PriceCondition412"
                parm(3) = "StockCode"
                parm(4) = "Market"
                parm(5) = "AmountUnit"
                parm(6) = "StockName"
                parm(7) = "LastPrice"

                parmcount = 7

                fncMakeSendParm = fncGetSendParm4(data)
            ' actionMethod is the only name.
            Case 7220

                parm(1) = "actionMethod" '処理方法

                parmcount = 1

                fncMakeSendParm = fncGetSendParm(data)

            ' Four names: actionMethod, token, orderIds and versionsByOrderId.
            Case 7222
                parm(1) = "actionMethod"
                parm(2) = "token"
                parm(3) = "orderIds"
                parm(4) = "versionsByOrderId"

                parmcount = 4

                fncMakeSendParm = fncGetSendParm(data)
            ' The longest list in this method, 63 names for fncGetSendParm4. Display and TA_
            ' fields, Enabled flags and dotted submit_param fields come first, followed by the
            ' window block. parm must accept index 63, or the assignment raises an
            ' index-out-of-range error.
            Case 7130
                '単価・株数の自動計算設定
                parm(1) = "__kott"
                parm(2) = "UturnFlag"
                parm(3) = "SymbolName"
                parm(4) = "MarketName"
                parm(5) = "BuySellName"
                parm(6) = "CapitalGains"
                parm(7) = "DeriveryType"
                parm(8) = "EffectiveEndDay"
                parm(9) = "EffectiveEndMsg"
                parm(10) = "FrontOrderTypeMsg"
                parm(11) = "Quantity"
                parm(12) = "RelayOrderID"
                parm(13) = "TA_Commission"
                parm(14) = "TA_CommissionTable"
                parm(15) = "TA_CommissionTax"
                parm(16) = "TA_DeliveryAmount"
                parm(17) = "TA_MarginRequirement"
                parm(18) = "TA_TradeAmount"
                parm(19) = "TradeType"

                parm(20) = "CapitalGainsEnabled"
                parm(21) = "DeriveryAmountEnabled"
                parm(22) = "DeriveryTypeEnabled"
                parm(23) = "SpecialConditionReportEnabled"
                parm(24) = "TA_MarginRequirementEnabled"


                ' The submit_param names are written with their dots exactly as the dotted strings
                ' appear. Slot 33, EffectiveDayIsSpecified, sits among them without the prefix.
                parm(25) = "submit_param.AccountNumber.AccountNum"
                parm(26) = "submit_param.AccountNumber.BranchNum"
                parm(27) = "submit_param.AccountNumber.CompanyNum"
                parm(28) = "submit_param.BuySell"
                parm(29) = "submit_param.CashMargin"
                parm(30) = "submit_param.Channel"
                parm(31) = "submit_param.EffectiveEnd"
                parm(32) = "submit_param.EffectiveStart"
                parm(33) = "EffectiveDayIsSpecified"
                parm(34) = "submit_param.Exchange"
                parm(35) = "submit_param.ExecOrderID"
                parm(36) = "submit_param.FrontOrderType"
                parm(37) = "submit_param.FundType"
                parm(38) = "submit_param.IgnoreFrontChecks"
                parm(39) = "submit_param.IgnoreTAChecks"
                parm(40) = "submit_param.IPAddress"
                parm(41) = "submit_param.Price"
                parm(42) = "submit_param.PriceType"
                parm(43) = "submit_param.Quantity"
                parm(44) = "submit_param.SecurityType"
                parm(45) = "submit_param.SPExecCondition"
                parm(46) = "submit_param.Symbol"
                parm(47) = "submit_param.TimeInForce"
                parm(48) = "submit_param.Trader"
                parm(49) = "submit_param.AutoPositionSelect"
                parm(50) = "submit_param.ReverseLimitOrder.Element"
                parm(51) = "submit_param.ReverseLimitOrder.Sign"
                parm(52) = "submit_param.ReverseLimitOrder.TargetPrice"
                parm(53) = "submit_param.DoubleLimitOrder.CorrectPrice"
                parm(54) = "submit_param.DoubleLimitOrder.Element"
                parm(55) = "submit_param.DoubleLimitOrder.Sign"
                parm(56) = "submit_param.DoubleLimitOrder.TargetPrice"
                'window=members
                parm(57) = "WINID_MEMBERS_TRADE_FUTURESNEW"
                parm(58) = "m.PwdCheckRequiredCheckboxValue"
                parm(59) = "GUID" '新規発注GUID
                parm(60) = "StockCode"
                parm(61) = "Market"
                parm(62) = "Amount"
                parm(63) = "PriceCondition"

                ' 63 takes in the window block from index 57, which includes GUID at 59.
                parmcount = 63

                fncMakeSendParm = fncGetSendParm4(data)

            ' Six names for fncGetSendParm4: a WINID_ name, GUID, code, market, amount and price
            ' condition.
            Case 7132
                parm(1) = "WINID_LIGHT_TRADE_FUTURESNEW"
                parm(2) = "GUID" '新規発注GUID
                parm(3) = "StockCode"
                parm(4) = "Market"
                parm(5) = "Amount"
                parm(6) = "PriceCondition"

                parmcount = 6

                fncMakeSendParm = fncGetSendParm4(data)

            ' Twenty-four names for fncGetSendParm4. FrontOrderType appears at both index 2 and
            ' index 10, and both are inside parmcount 24.
            Case 7230

                parm(1) = "OrderID"
                parm(2) = "FrontOrderType"
                parm(3) = "password"
                parm(4) = "CashMargin"

                parm(5) = "CommissionType"
                parm(6) = "CumQty"
                parm(7) = "DelivType"
                parm(8) = "Exchange"
                parm(9) = "ExpireDay"
                parm(10) = "FrontOrderType"
                parm(11) = "Instrument.Symbol"
                parm(12) = "Instrument.SecurityType"
                parm(13) = "OrderQty"
                parm(14) = "RecvTime"
                parm(15) = "Remarks"
                parm(16) = "Side"
                parm(17) = "RecvPriceType"
                parm(18) = "WINID_MEMBERS_TRADE_FUTURESEDIT"
                parm(19) = "GUID" '新規発注GUID
                parm(20) = "m.PwdCheckRequiredCheckboxValue"
                parm(21) = "StockCode"
                parm(22) = "Market"
                parm(23) = "Amount"
                parm(24) = "PriceCondition"

                ' 24 ends at PriceCondition and covers both FrontOrderType entries.
                parmcount = 24

                fncMakeSendParm = fncGetSendParm4(data)
            ' Two names: a WINID_ edit name and GUID.
            Case 7232

                parm(1) = "WINID_LIGHT_TRADE_FUTURESEDIT"
                parm(2) = "GUID" '新規発注GUID
                parmcount = 2
                fncMakeSendParm = fncGetSendParm4(data)

            ' Confirm step with nine names, including option type, put or call, contract year and
            ' month, and exercise price.
            Case 8010 ' Confirm
                '差益抽出
                parm(1) = "commitFlg" 'フォーム値
                parm(2) = "optionType"
                parm(3) = "putCallKbn"
                parm(4) = "contractYear"
                parm(5) = "contractMonth"
                parm(6) = "exercisePrice"
                parm(7) = "refundKbn"
                parm(8) = "secTypeKbn"
                parm(9) = "conditionKbn" 'フォーム値
                parmcount = 9

                fncMakeSendParm = fncGetSendParm(data)
            ' Four names: actionMethod, token, targetContractKey and productCode.
            Case 8020
                parm(1) = "actionMethod" '処理方法(Java側から指定)
                parm(2) = "token" 'トークン（Java側から指定）
                parm(3) = "targetContractKey"
                parm(4) = "productCode"

                parmcount = 4

                fncMakeSendParm = fncGetSendParm(data)

            ' Twelve names. targetContractKey replaces the product and side fields of Case 7120,
            ' and the quantity-to-forcedRegist block follows unchanged.
            Case 8120
                parm(1) = "actionMethod" '処理方法(Java側から指定)
                parm(2) = "token" 'トークン（Java側から指定）
                parm(3) = "targetContractKey"
                parm(4) = "quantity"
                parm(5) = "executionType"
                parm(6) = "priceType"
                parm(7) = "orderPrice"
                parm(8) = "orderType"
                parm(9) = "triggerPrice"
                parm(10) = "expirationType"
                parm(11) = "commissionChannel"
                parm(12) = "forcedRegist"

                parmcount = 12

                fncMakeSendParm = fncGetSendParm(data)

            ' Twenty-one names for fncGetSendParm4. The first fifteen match Case 7030. BaseDate,
            ' GroupDateType, BuySell and PosSumRemainderQty follow, so the two
            ' effectiveDayViewModel names move to indices 20 and 21.
            Case 8030
                parm(1) = "__kott"
                parm(2) = "MarginRequirement"
                parm(3) = "OptionSellTradeLimit.Value"
                parm(4) = "OptionBuyTradeLimit.Value"
                parm(5) = "FutureTradeLimit.Value"
                parm(6) = "InsAndQuote.InstrumentDeriv.Symbol"
                parm(7) = "InsAndQuote.InstrumentDeriv.SymbolName"
                parm(8) = "InsAndQuote.InstrumentDeriv.SecurityType"
                parm(9) = "InsAndQuote.InstrumentDeriv.TradeEnd"
                parm(10) = "InsAndQuote.InstrumentDeriv.Exchange"
                parm(11) = "InsAndQuote.InstrumentDeriv.StandardTradeUnit"
                parm(12) = "InsAndQuote.InstrumentDeriv.PriceDecimalPointPosition"
                parm(13) = "NewOrPaymentFlag" '"NEW"
                parm(14) = "KabuStationLogoutExecEnable"
                parm(15) = "PosSumSideCode"
                parm(16) = "BaseDate"
                parm(17) = "GroupDateType"
                parm(18) = "BuySell"
                parm(19) = "PosSumRemainderQty"
                parm(20) = "effectiveDayViewModel.EffectiveStartDay"
                parm(21) = "effectiveDayViewModel.EffectiveEndDay_Today"
                parmcount = 21
                fncMakeSendParm = fncGetSendParm4(data)
            ' Five names for fncGetSendParm4. This list has no Market name, in the same way as
            ' Case 4030.
            Case 8032
                parm(1) = "WINID_LIGHT_TRADE_FUTURESPAYMENT"
                parm(2) = "PriceCondition412"
                parm(3) = "StockCode"
                parm(4) = "StockName"
                parm(5) = "LastPrice"

                parmcount = 5

                fncMakeSendParm = fncGetSendParm4(data)
            ' Sixty names, matching Case 7130 except that the three ReverseLimitOrder names are
            ' left out. The DoubleLimitOrder block therefore starts at index 50 instead of 53, and
            ' the window block at 54 instead of 57.
            Case 8130
                parm(1) = "__kott"
                parm(2) = "UturnFlag"
                parm(3) = "SymbolName"
                parm(4) = "MarketName"
                parm(5) = "BuySellName"
                parm(6) = "CapitalGains"
                parm(7) = "DeriveryType"
                parm(8) = "EffectiveEndDay"
                parm(9) = "EffectiveEndMsg"
                parm(10) = "FrontOrderTypeMsg"
                parm(11) = "Quantity"
                parm(12) = "RelayOrderID"
                parm(13) = "TA_Commission"
                parm(14) = "TA_CommissionTable"
                parm(15) = "TA_CommissionTax"
                parm(16) = "TA_DeliveryAmount"
                parm(17) = "TA_MarginRequirement"
                parm(18) = "TA_TradeAmount"
                parm(19) = "TradeType"

                parm(20) = "CapitalGainsEnabled"
                parm(21) = "DeriveryAmountEnabled"
                parm(22) = "DeriveryTypeEnabled"
                parm(23) = "SpecialConditionReportEnabled"
                parm(24) = "TA_MarginRequirementEnabled"


                parm(25) = "submit_param.AccountNumber.AccountNum"
                parm(26) = "submit_param.AccountNumber.BranchNum"
                parm(27) = "submit_param.AccountNumber.CompanyNum"
                parm(28) = "submit_param.BuySell"
                parm(29) = "submit_param.CashMargin"
                parm(30) = "submit_param.Channel"
                parm(31) = "submit_param.EffectiveEnd"
                parm(32) = "submit_param.EffectiveStart"
                parm(33) = "EffectiveDayIsSpecified"
                parm(34) = "submit_param.Exchange"
                parm(35) = "submit_param.ExecOrderID"
                parm(36) = "submit_param.FrontOrderType"
                parm(37) = "submit_param.FundType"
                parm(38) = "submit_param.IgnoreFrontChecks"
                parm(39) = "submit_param.IgnoreTAChecks"
                parm(40) = "submit_param.IPAddress"
                parm(41) = "submit_param.Price"
                parm(42) = "submit_param.PriceType"
                parm(43) = "submit_param.Quantity"
                parm(44) = "submit_param.SecurityType"
                parm(45) = "submit_param.SPExecCondition"
                parm(46) = "submit_param.Symbol"
                parm(47) = "submit_param.TimeInForce"
                parm(48) = "submit_param.Trader"
                parm(49) = "submit_param.AutoPositionSelect"
                parm(50) = "submit_param.DoubleLimitOrder.CorrectPrice"
                parm(51) = "submit_param.DoubleLimitOrder.Element"
                parm(52) = "submit_param.DoubleLimitOrder.Sign"
                parm(53) = "submit_param.DoubleLimitOrder.TargetPrice"
                'window=members
                parm(54) = "WINID_MEMBERS_TRADE_FUTURESNEW"
                parm(55) = "m.PwdCheckRequiredCheckboxValue"
                parm(56) = "GUID" '新規発注GUID
                parm(57) = "StockCode"
                parm(58) = "Market"
                parm(59) = "Amount"
                parm(60) = "PriceCondition"

                ' 60 is three fewer than Case 7130 because of the missing ReverseLimitOrder names.
                parmcount = 60

                fncMakeSendParm = fncGetSendParm4(data)

            ' Six names for fncGetSendParm4, the same shape as Case 7132 with a different WINID_
            ' name.
            Case 8132
                parm(1) = "WINID_LIGHT_TRADE_FUTURESPAYMENT"
                parm(2) = "GUID" '新規発注GUID
                parm(3) = "StockCode"
                parm(4) = "Market"
                parm(5) = "Amount"
                parm(6) = "PriceCondition"

                parmcount = 6

                fncMakeSendParm = fncGetSendParm4(data)
            ' A one-name list for fncGetSendParm4.
            Case 8530
                parm(1) = "WINID_LIGHT_TRADE_FUTURESPAYMENT"

                parmcount = 1

                fncMakeSendParm = fncGetSendParm4(data)

            ' Sixteen names. Compared with Case 1000, tradeType and accountCd are added after
            ' stopOrderType, and eventType and orderSequence are left out, so the count stays at
            ' 16.
            Case 20000

                'クイック注文：新規注文入力

                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "hiddenMarketCd" '市場コード
                parm(4) = "marketNm" '市場名
                parm(5) = "stopOrderType" '逆指値チェックフラグ
                parm(6) = "tradeType"
                parm(7) = "accountCd"
                parm(8) = "newStopOrderType"
                parm(9) = "priceFlag"
                parm(10) = "marketExecCond" '成行条件
                parm(11) = "waitExecCond" '待機条件
                parm(12) = "BV_SessionID" 'セッションID
                parm(13) = "BV_EngineID" 'エンジンID
                parm(14) = "type" 'type
                parm(15) = "sub_type" 'sub_type
                parm(16) = "local" 'local
                parmcount = 16

                fncMakeSendParm = fncGetSendParm(data)

            ' Two names: commitFlg and dscrCD.
            Case 20100

                parm(1) = "commitFlg"
                parm(2) = "dscrCD"
                parmcount = 2

                fncMakeSendParm = fncGetSendParm(data)

            ' Two-pass case whose second list holds 12 names. After the refill, parm(13) still
            ' holds _ReturnPageInfo, and parmcount 12 keeps it out of the second list.
            Case 20200
                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13

                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "BE_WSTM4050"
                parm(2) = "BE_WSTM4080" '使用不能説明
                parm(3) = "buy_sell"
                parm(4) = "random_key"
                parm(5) = "page_flag"
                parm(6) = "stock_sec_code_mul"
                parm(7) = "stock_sec_code"
                parm(8) = "limit"
                parm(9) = "cg_tax_kbn"
                parm(10) = "ukew_hoho"
                parm(11) = "display_mode"
                parm(12) = "exchange_code_temp_2"

                ' Lowered from 13 to 12, so the leftover page name at index 13 is not sent a
                ' second time.
                parmcount = 12

                dataTmp2 = fncGetSendParm(data)

                ' Page part and screen part, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Two-pass case with a 10-name second list. After the refill, slots 11 to 13 still
            ' hold the last three page names, and parmcount 10 excludes them.
            Case 20210
                parm(1) = "_PageID"
                parm(2) = "_DataStoreID"
                parm(3) = "_SeqNo"
                parm(4) = "_ControlID"
                parm(5) = "_WID"
                parm(6) = "_ORGWID"
                parm(7) = "_WIDManager"
                parm(8) = "_WBSessionID"
                parm(9) = "_preProcess"
                parm(10) = "_TimeOutControl"
                parm(11) = "_WIDMode"
                parm(12) = "_WindowName"
                parm(13) = "_ReturnPageInfo"

                parmcount = 13

                dataTmp1 = fncGetSendParmx(data)

                parm(1) = "BE_WSTM4080" '使用不能説明
                parm(2) = "page_flag"
                parm(3) = "buy_sell"
                parm(4) = "hitokutei_trade_kbn"
                parm(5) = "stock_sec_code_mul"
                parm(6) = "stock_sec_code"
                parm(7) = "quantity_unit_kbn"
                parm(8) = "market"
                parm(9) = "exchange_code"
                parm(10) = "specific_account_kbn"

                ' Must be 10. Any higher value would pull the leftover page names back into the
                ' second list.
                parmcount = 10

                dataTmp2 = fncGetSendParm(data)

                ' Page part and screen part, joined by one ampersand.
                fncMakeSendParm = dataTmp1 & "&" & dataTmp2

            ' Eighteen names, the same as Case 3000 without eventType and orderSequence.
            Case 21000
                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "hiddenMarketCd" '市場コード
                parm(4) = "marketNm" '市場名
                parm(5) = "stopOrderType" '逆指値チェックフラグ
                parm(6) = "tradeType"
                parm(7) = "accountCd"
                parm(8) = "stockValue"
                parm(9) = "orderWaitValue"
                parm(10) = "newStopOrderType"
                parm(11) = "priceFlag"
                parm(12) = "marketExecCond" '成行条件
                parm(13) = "waitExecCond" '待機条件
                parm(14) = "BV_SessionID" 'セッションID
                parm(15) = "BV_EngineID" 'エンジンID
                parm(16) = "type"
                parm(17) = "sub_type"
                parm(18) = "local"
                parmcount = 18

                fncMakeSendParm = fncGetSendParm(data)

            ' Twenty-one names, the same as Case 4000 without eventType and orderSequence.
            ' repayCnt stays at index 16.
            Case 22000
                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "marketCd" '市場コード
                parm(4) = "marketNm" '市場名
                parm(5) = "stopOrderType" '逆指値チェックフラグ
                parm(6) = "tradeType"
                parm(7) = "accountCd"
                parm(8) = "marginType"
                parm(9) = "marginTypeNm"
                parm(10) = "maturityType"
                parm(11) = "maturityNm"
                parm(12) = "newStopOrderType"
                parm(13) = "priceFlag"
                parm(14) = "marketExecCond" '成行条件
                parm(15) = "waitExecCond" '待機条件
                parm(16) = "repayCnt" '返済建玉件数
                parm(17) = "BV_SessionID" 'セッションID
                parm(18) = "BV_EngineID" 'エンジンID
                parm(19) = "type"
                parm(20) = "sub_type"
                parm(21) = "local"
                parmcount = 21

                fncMakeSendParm = fncGetSendParm(data)

            ' Sixteen names, the same as Case 5000 without eventType.
            Case 23000
                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "marketCd" '市場コード
                parm(4) = "marketNm"
                parm(5) = "tradeType"
                parm(6) = "quotAccountCd"
                parm(7) = "marginType" '信用取引区分
                parm(8) = "marginTypeNm" '信用取引区分
                parm(9) = "maturityType" '弁済期日種別
                parm(10) = "maturityNm" '弁済期日種別
                parm(11) = "receiptCnt"
                parm(12) = "BV_SessionID" 'セッションID
                parm(13) = "BV_EngineID" 'エンジンID
                parm(14) = "type"
                parm(15) = "sub_type"
                parm(16) = "local"
                parmcount = 16

                fncMakeSendParm = fncGetSendParm(data)

            ' Sixteen names, the same as Case 6000 without eventType, with deliveryCnt at index
            ' 11.
            Case 24000
                parm(1) = "dscrCd" '銘柄コード
                parm(2) = "dscrNm" '銘柄名
                parm(3) = "marketCd" '市場コード
                parm(4) = "marketNm"
                parm(5) = "tradeType"
                parm(6) = "quotAccountCd"
                parm(7) = "marginType" '信用取引区分
                parm(8) = "marginTypeNm" '信用取引区分
                parm(9) = "maturityType" '弁済期日種別
                parm(10) = "maturityNm" '弁済期日種別
                parm(11) = "deliveryCnt"
                parm(12) = "BV_SessionID" 'セッションID
                parm(13) = "BV_EngineID" 'エンジンID
                parm(14) = "type"
                parm(15) = "sub_type"
                parm(16) = "local"
                parmcount = 16

                ' This is the last Case. Any selectid not listed leaves the empty string set
                ' before the Select.
                fncMakeSendParm = fncGetSendParm(data)

        End Select

    End Function
End Class
