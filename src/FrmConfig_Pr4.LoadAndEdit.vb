Option Strict Off
Option Explicit On

Imports System.Text

Partial Friend Class FrmConfig_Pr4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Load centres the form over Frm_Main, shifted 20 px to the right. For example, a main width
    ''' of 800 and a form width of 400 give Left = 200 + 20 + Frm_Main.Left.
    ''' </summary>
    Private Sub FrmConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        '位置指定
        Me.Left = CInt((My.Forms.Frm_Main.Width - Me.Width) / 2) + 20 + My.Forms.Frm_Main.Left
        Me.Top = CInt((My.Forms.Frm_Main.Height - Me.Height) / 2) + My.Forms.Frm_Main.Top

        ' RadioButs_Click reads this cached value: when it is 1, changes are accepted without the
        ' erase prompt.
        intAllDataZero = Sys.intAllDataZero
        ' The flag is held True while the controls are built and filled, and is cleared below once
        ' loading is done.
        blnEvCancel = True
        ' This call must come before PrSubDspRefresh, because it fills the combo items and builds
        ' the ChkButs, CmbBoxs and RadioButs arrays that the refresh indexes into.
        Call PrSubSet_CreateCtrl()              'イベント設定 
        ' bytSetUp stays as read and acts as the baseline. RadioButs_Click compares clicks against
        ' it to tell whether a setting really changed.
        bytSetUp = PrFncReadSetupData(0)        '原本情報保存

        '設定情報セット
        ReDim bytSetUp_Update(bytSetUp.Length - 1)
        ' Every edit goes into this separate copy, so bytSetUp keeps the values the form was
        ' opened with.
        Buffer.BlockCopy(bytSetUp, 0, bytSetUp_Update, 0, bytSetUp.Length)

        '残り容量を取得する。
        intDrvSize = CInt(CLng(mdlFileCtrl.PuFncGetDrvFree(Sys.strRootDir, 1)) / 1048576)

        ' Setting SelectedIndex here raises CmbBoxs_SelectedValueChanged. For index 0 that handler
        ' only repeats the disabled, unchecked state that CreateCtrl already set.
        Call PrSubDspRefresh(bytSetUp)

        '========================================================
        'ユニットメタデータ
        '========================================================
        Call PrSubSet_Output_SdName()                          'SDモジュール名

        'アナリシスソフトのバージョン情報を表示する
        Call Me.PrSubSet_Output_MainVersion()

        ' Both counters start from zero every time the form opens.
        intStatus = 0           'サブキー回数
        intCloseNo = 0          '強制終了ボタン回数

        blnOddCls = False       '手動走行距離のクリア
        blnEvCancel = False     'イベント設定が変更された場合のフラグ

        ' If byte 4 or byte 7 of the loaded data holds &H55, both buffers are dropped and the form
        ' closes right after loading. RadioButs_Click writes that same value into byte 4 of the
        ' update copy.
        If bytSetUp(4) = &H55 Or bytSetUp(7) = &H55 Then
            bytSetUp = Nothing
            bytSetUp_Update = Nothing
            bytSetUp = Nothing
            bytSetUp_Update = Nothing
            Me.Close()
        End If

    End Sub

    ''' <summary>
    '''イベント設定セット
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrSubSet_CreateCtrl()
        ' The handlers below are attached in code, not with Handles. CreateCtrl runs once per
        ' load, so each control gets one handler.
        Dim intIndex As Integer

        '共通データ用コンボボックス生成
        Call PrSubSetItemShockLevel(ComboBox1)          '衝撃レベル
        Call PrSubSetItemRecMode1(ComboBox2)            '記録モード
        Call PrSubSetItemRecMode2(ComboBox9)            '録画フレームレート
        Call PrSubSetItemVolume(ComboBox3)              '音量設定
        Call PrSubSetItemPULS(ComboBox4)                'CPUクロック設定
        Call PrSubSetItemOIL(ComboBox5)                 '油脂類交換閾値
        Call PrSubSetItemCheck(ComboBox6)               '早朝中型合物検知閾値
        Call PrSubSetItemDSup(ComboBox7)                '制動距離と速度の閾値
        Call PrSubSetItemAlarm(ComboBox8)               'クルコン解除警告閾値

        'イグニッション用コンボボックス生成
        Call PrSubSetItemRecMode3(ComboBox10)           '記録モード
        Call PrSubSetItemRecMode4(ComboBox11)           '録画フレームレート
        '駐車モード用コンボボックス生成
        Call PrSubSetItemRecMode5(ComboBox13)           '記録モード
        Call PrSubSetItemRecMode6(ComboBox14)           '録画フレームレート
        Call PrSubSetItemShockLevel1(ComboBox15)        '衝撃レベル
        Call PrSubSetItemCancelTime(ComboBox16)         'イベント検知後アイドル状態
        ' ComboBox16 and ComboBox17 are both filled by PrSubSetItemCancelTime, so they offer the
        ' same item list.
        Call PrSubSetItemCancelTime(ComboBox17)         '録画データの最大時間　15分に拡張
        Call PrSubSetItemMaxTime(ComboBox18)            '記録データの最大数
        Call PrSubSetItemStopValtage(ComboBox19)        '駐車間録画のバッテリー停止電圧
        Call PrSubSetItemRecArea(ComboBox20)            '記録モードの録画領域
        Call PrSubSetItemExtItem(ComboBox21)            '外部入力i/f設定
        Call PrSubSetItemExtEvent(ComboBox22)           'i/f動作設定

        '========================================================
        'COMMOM(設定変更CheckBox)
        '========================================================
        'CheckBox設定
        ChkButs = New CheckBox() {CheckBox1, CheckBox2, CheckBox3, CheckBox4, CheckBox5}

        'ComboBox設定
        CmbBoxs = New ComboBox() {ComboBox3, ComboBox5, ComboBox6, ComboBox7, ComboBox8}


        '========================================================
        'RadioButton
        '========================================================
        RadioButs = New RadioButton() {RadioButton1, RadioButton2, RadioButton3, RadioButton4, RadioButton5, _
                                        RadioButton6, RadioButton7, RadioButton8, RadioButton9, RadioButton10, _
                                        RadioButton11, RadioButton12, RadioButton13, RadioButton14, RadioButton15, _
                                        RadioButton16, RadioButton17, RadioButton18, RadioButton19, RadioButton20, _
                                        RadioButton21, RadioButton22}

        '共通設定　初期設定
        For intIndex = 0 To ChkButs.Length - 1
            ' Index i of ChkButs is paired with index i of CmbBoxs. Both handlers find the
            ' sender's index and act on the control at that same index in the other array.
            AddHandler ChkButs(intIndex).Click, AddressOf ChkButs_Click
            ChkButs(intIndex).Checked = False
        Next

        '共通設定　初期設定
        For intIndex = 0 To CmbBoxs.Length - 1
            AddHandler CmbBoxs(intIndex).SelectedValueChanged, AddressOf CmbBoxs_SelectedValueChanged
            ' Each paired combo starts disabled. PrSubDspRefresh enables it only when its stored
            ' value is nonzero.
            CmbBoxs(intIndex).Enabled = False
        Next

        For intIndex = 0 To RadioButs.Length - 1
            ' RadioButs holds ON/OFF pairs: even indexes are ON and the following odd index is OFF
            ' for the same setting, and RadioButs_Click depends on this layout.
            AddHandler RadioButs(intIndex).Click, AddressOf RadioButs_Click
        Next
    End Sub

    ''' <summary>
    ''' 設定表示の更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrSubDspRefresh(ByVal pbytdata As Byte())
        '***************************************************************
        '入力値を設定する
        '***************************************************************
        If pbytdata(DEF_UOF_SWEVST) Then    '走行中
            ' With Option Strict Off, any nonzero byte counts as True. The selected button of the
            ' pair gets SystemColors.Control as its text colour and the other is greyed.
            RadioButs(0).Checked = True
            RadioButs(0).ForeColor = SystemColors.Control
            RadioButs(1).ForeColor = Color.Gray
        Else
            RadioButs(1).Checked = True
            RadioButs(1).ForeColor = SystemColors.Control
            RadioButs(0).ForeColor = Color.Gray
        End If
        ' The shock-event pair also decides whether the shock-level combo can be used.
        If pbytdata(DEF_UOF_SHEVST) Then    '衝撃検知時
            RadioButs(2).Checked = True
            RadioButs(2).ForeColor = SystemColors.Control
            RadioButs(3).ForeColor = Color.Gray
            ComboBox1.Enabled = True
        Else
            RadioButs(3).Checked = True
            RadioButs(3).ForeColor = SystemColors.Control
            RadioButs(2).ForeColor = Color.Gray
            ComboBox1.Enabled = False
        End If
        If pbytdata(DEF_UOF_SPEVST) Then    'SP時
            RadioButs(4).Checked = True
            RadioButs(4).ForeColor = SystemColors.Control
            RadioButs(5).ForeColor = Color.Gray
        Else
            RadioButs(5).Checked = True
            RadioButs(5).ForeColor = SystemColors.Control
            RadioButs(4).ForeColor = Color.Gray
        End If
        If pbytdata(DEF_UOF_ALLREC) Then    '常時
            RadioButs(6).Checked = True
            RadioButs(6).ForeColor = SystemColors.Control
            RadioButs(7).ForeColor = Color.Gray
        Else
            RadioButs(7).Checked = True
            RadioButs(7).ForeColor = SystemColors.Control
            RadioButs(6).ForeColor = Color.Gray
        End If
        If pbytdata(DEF_UOF_SRECON) Then    'SREC On時
            RadioButs(8).Checked = True
            RadioButs(8).ForeColor = SystemColors.Control
            RadioButs(9).ForeColor = Color.Gray
        Else
            RadioButs(9).Checked = True
            RadioButs(9).ForeColor = SystemColors.Control
            RadioButs(8).ForeColor = Color.Gray
        End If
        If pbytdata(DEF_UOF_LEDSET) Then
            RadioButs(10).Checked = True
            RadioButs(10).ForeColor = SystemColors.Control
            RadioButs(11).ForeColor = Color.Gray
        Else
            RadioButs(11).Checked = True
            RadioButs(11).ForeColor = SystemColors.Control
            RadioButs(10).ForeColor = Color.Gray
        End If
        If pbytdata(DEF_UOF_GPSANA) Then
            RadioButs(12).Checked = True
            RadioButs(12).ForeColor = SystemColors.Control
            RadioButs(13).ForeColor = Color.Gray
        Else
            RadioButs(13).Checked = True
            RadioButs(13).ForeColor = SystemColors.Control
            RadioButs(12).ForeColor = Color.Gray
        End If
        If pbytdata(DEF_UOF_ECOMOD) Then    'エコモード
            RadioButs(14).Checked = True
            RadioButs(14).ForeColor = SystemColors.Control
            RadioButs(15).ForeColor = Color.Gray
        Else
            RadioButs(15).Checked = True
            RadioButs(15).ForeColor = SystemColors.Control
            RadioButs(14).ForeColor = Color.Gray
        End If

        'イベント設定
        ComboBox1.SelectedIndex = pbytdata(DEF_UOF_SHKLEV)      '衝撃レベル 
        ' The recording mode is stored 1-based: a stored 3 shows index 2, and a stored 0 falls
        ' back to index 0. PrSubDspGetUpdate adds the 1 back.
        If pbytdata(DEF_UOF_RECSIZ) > 0 Then                    '記録モード
            ComboBox2.SelectedIndex = pbytdata(DEF_UOF_RECSIZ) - 1
        Else
            ComboBox2.SelectedIndex = 0
        End If
        ' The frame rate is stored with an offset of 2: a stored 4 shows index 2, and stored
        ' values 0 or 1 show index 0.
        If pbytdata(DEF_UOF_RECFLM) > 1 Then                    '録画フレームレート
            ComboBox9.SelectedIndex = pbytdata(DEF_UOF_RECFLM) - 2
        Else
            ComboBox9.SelectedIndex = 0
        End If

        ' Bytes without an offset are used directly as the index. A value beyond the item count
        ' makes SelectedIndex throw ArgumentOutOfRangeException.
        ComboBox4.SelectedIndex = pbytdata(DEF_UOF_CPULST)      'CPUクロック設定
        ' A nonzero value also ticks the paired checkbox and enables the combo. A zero value
        ' leaves both unchecked and disabled.
        CmbBoxs(0).SelectedIndex = pbytdata(DEF_UOF_VOLSET)     '音量設定
        If pbytdata(DEF_UOF_VOLSET) Then
            ChkButs(0).Checked = True
            CmbBoxs(0).Enabled = True
        End If

        CmbBoxs(1).SelectedIndex = pbytdata(DEF_UOF_OILCHG)     '油脂交換閾値の距離
        If pbytdata(DEF_UOF_OILCHG) Then
            ChkButs(1).Checked = True
            CmbBoxs(1).Enabled = True
        End If

        CmbBoxs(2).SelectedIndex = pbytdata(DEF_UOF_12TSET)    '早朝中形動物検知　閾値 
        If pbytdata(DEF_UOF_12TSET) Then
            ChkButs(2).Checked = True
            CmbBoxs(2).Enabled = True
        End If

        CmbBoxs(3).SelectedIndex = pbytdata(DEF_UOF_SAFEST)     '制動距離と速度
        If pbytdata(DEF_UOF_SAFEST) Then
            ChkButs(3).Checked = True
            CmbBoxs(3).Enabled = True
        End If

        ' In the zero case, the SP event pair (RadioButs 4/5) is also shown as OFF, whatever
        ' DEF_UOF_SPEVST held above.
        CmbBoxs(4).SelectedIndex = pbytdata(DEF_UOF_SPDALM)     'クルコン解除警戒閾値
        If pbytdata(DEF_UOF_SPDALM) Then
            ChkButs(4).Checked = True
            CmbBoxs(4).Enabled = True
        Else
            RadioButs(5).Checked = True
            RadioButs(5).ForeColor = SystemColors.Control
            RadioButs(4).ForeColor = Color.Gray
        End If

        ' Four little-endian bytes are read as an Int32, divided by 1000 and shown with two
        ' decimals, so 123456 displays as "123.46 Km".
        Label19.Text = (BitConverter.ToInt32(pbytdata, DEF_UOF_OILODO) / 1000).ToString("###0.00") & " Km"

        'イグニッション及び
        If pbytdata(DEF_UOF_RECSZI) = 2 Then                    'イグニッション動作
            ' A stored 2 shows as index 1, and every other stored value is used directly as the
            ' index. At write-back, index 1 is stored as 2.
            ComboBox10.SelectedIndex = pbytdata(DEF_UOF_RECSZI) - 1
        Else
            ComboBox10.SelectedIndex = pbytdata(DEF_UOF_RECSZI)
        End If

        ComboBox11.SelectedIndex = pbytdata(DEF_UOF_RECFMI)               '録画フレームレート

        If pbytdata(DEF_UOF_PARKIN) Then    '駐車間
            RadioButs(20).Checked = True
            RadioButs(20).ForeColor = SystemColors.Control
            RadioButs(21).ForeColor = Color.Gray
        Else
            RadioButs(21).Checked = True
            RadioButs(21).ForeColor = SystemColors.Control
            RadioButs(20).ForeColor = Color.Gray
        End If

        ' This is the same 1-based mapping as the main recording mode: stored 0 or 1 both show
        ' index 0.
        If pbytdata(DEF_UOF_RECSZP) > 0 Then    '記録モード
            ComboBox13.SelectedIndex = pbytdata(DEF_UOF_RECSZP) - 1
        Else
            ComboBox13.SelectedIndex = 0
        End If

        ' This is the same 2-to-index-1 mapping as the ignition recording mode.
        If pbytdata(DEF_UOF_RECFMP) = 2 Then
            ComboBox14.SelectedIndex = pbytdata(DEF_UOF_RECFMP) - 1
        Else
            ComboBox14.SelectedIndex = pbytdata(DEF_UOF_RECFMP)
        End If

        If pbytdata(DEF_UOF_SREONP) Then    'SREC On時
            RadioButs(16).Checked = True
            RadioButs(16).ForeColor = SystemColors.Control
            RadioButs(17).ForeColor = Color.Gray
        Else
            RadioButs(17).Checked = True
            RadioButs(17).ForeColor = SystemColors.Control
            RadioButs(16).ForeColor = Color.Gray
        End If

        ComboBox15.SelectedIndex = pbytdata(DEF_UOF_SHKLVP)     '衝撃レベル P
        ComboBox16.SelectedIndex = pbytdata(DEF_UOF_CANTMO)     'イベント検知後アイドル状態
        ComboBox17.SelectedIndex = pbytdata(DEF_UOF_CANTMI)     '録画データの最大時間
        ComboBox18.SelectedIndex = pbytdata(DEF_UOF_MAXTIM)     '記録データの最大数
        ComboBox19.SelectedIndex = pbytdata(DEF_UOF_PAKVAL)     '駐車間録画のバッテリー停止電圧
        ComboBox20.SelectedIndex = pbytdata(DEF_UOF_PAKARA)     '記録モードの録画領域
        '外部入力i/f設定
        ComboBox21.SelectedIndex = pbytdata(DEF_UOF_EXTSET)
        If pbytdata(DEF_UOF_EXTINT) Then
            RadioButs(18).Checked = True
            RadioButs(18).ForeColor = SystemColors.Control
            RadioButs(19).ForeColor = Color.Gray
        Else
            RadioButs(19).Checked = True
            RadioButs(19).ForeColor = SystemColors.Control
            RadioButs(18).ForeColor = Color.Gray
        End If
        'i/f動作設定
        ComboBox22.SelectedIndex = pbytdata(DEF_UOF_EXTEVT)
        ' Both panels are hidden on every refresh.
        Panel32.Visible = False
        Panel33.Visible = False
    End Sub

    ''' <summary>
    ''' 設定表示の更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrSubDspGetUpdate()
        '***************************************************************
        'バックアップデータにコピーする
        '***************************************************************
        '設定情報をコピー
        If RadioButs(0).Checked = True Then             '走行中
            ' This is the inverse of PrSubDspRefresh. Each pair is stored as 1 when its even (ON)
            ' button is checked and 0 otherwise, and the result goes only into bytSetUp_Update.
            bytSetUp_Update(DEF_UOF_SWEVST) = 1
        Else
            bytSetUp_Update(DEF_UOF_SWEVST) = 0
        End If

        If RadioButs(2).Checked = True Then             '衝撃検知時
            bytSetUp_Update(DEF_UOF_SHEVST) = 1
        Else
            bytSetUp_Update(DEF_UOF_SHEVST) = 0
        End If

        If RadioButs(4).Checked = True Then             'SP時
            bytSetUp_Update(DEF_UOF_SPEVST) = 1
        Else
            bytSetUp_Update(DEF_UOF_SPEVST) = 0
        End If

        If RadioButs(6).Checked = True Then             '常時
            bytSetUp_Update(DEF_UOF_ALLREC) = 1
        Else
            bytSetUp_Update(DEF_UOF_ALLREC) = 0
        End If

        If RadioButs(8).Checked = True Then             'SREC　ON
            bytSetUp_Update(DEF_UOF_SRECON) = 1
        Else
            bytSetUp_Update(DEF_UOF_SRECON) = 0
        End If

        If RadioButs(10).Checked = True Then             'LED設定
            bytSetUp_Update(DEF_UOF_LEDSET) = 1
        Else
            bytSetUp_Update(DEF_UOF_LEDSET) = 0
        End If

        If RadioButs(12).Checked = True Then             'GPSa
            bytSetUp_Update(DEF_UOF_GPSANA) = 1
        Else
            bytSetUp_Update(DEF_UOF_GPSANA) = 0
        End If

        If RadioButs(14).Checked = True Then             'エコモード
            bytSetUp_Update(DEF_UOF_ECOMOD) = 1
        Else
            bytSetUp_Update(DEF_UOF_ECOMOD) = 0
        End If

        ' An Integer SelectedIndex is narrowed to Byte implicitly. An index of -1 (no selection)
        ' would raise an OverflowException.
        bytSetUp_Update(DEF_UOF_SHKLEV) = ComboBox1.SelectedIndex      '衝撃レベル 
        ' This reverses the 1-based read: index 2 is stored as 3.
        bytSetUp_Update(DEF_UOF_RECSIZ) = CByte(ComboBox2.SelectedIndex) + 1 '記録モード
        ' This reverses the offset of 2: index 2 is stored as 4.
        bytSetUp_Update(DEF_UOF_RECFLM) = CByte(ComboBox9.SelectedIndex) + 2 '録画フレームレート

        bytSetUp_Update(DEF_UOF_CPULST) = ComboBox4.SelectedIndex    'CPUクロック設定
        bytSetUp_Update(DEF_UOF_VOLSET) = CmbBoxs(0).SelectedIndex   '音量設定
        bytSetUp_Update(DEF_UOF_OILCHG) = CmbBoxs(1).SelectedIndex   'あぶらこうかん　距離
        bytSetUp_Update(DEF_UOF_12TSET) = CmbBoxs(2).SelectedIndex   '早朝中形動物検知　閾値 
        bytSetUp_Update(DEF_UOF_SAFEST) = CmbBoxs(3).SelectedIndex   '制動距離と速度
        bytSetUp_Update(DEF_UOF_SPDALM) = CmbBoxs(4).SelectedIndex   'クルコン解除警戒閾値
        ' blnOddCls is set only by BtnClrOdd_Click. The byte at DEF_UOF_OILODO and bytes 41 to 43
        ' are zeroed only here, not when the button is clicked.
        If blnOddCls = True Then            '手動走行距離クリア
            bytSetUp_Update(DEF_UOF_OILODO) = 0
            bytSetUp_Update(41) = 0
            bytSetUp_Update(42) = 0
            bytSetUp_Update(43) = 0
        End If

        ' Only index 1 is shifted (to 2). Other indexes are stored unchanged.
        If ComboBox10.SelectedIndex = 1 Then                '記録モード　イグニッション動作
            bytSetUp_Update(DEF_UOF_RECSZI) = CByte(ComboBox10.SelectedIndex) + 1
        Else
            bytSetUp_Update(DEF_UOF_RECSZI) = ComboBox10.SelectedIndex
        End If

        bytSetUp_Update(DEF_UOF_RECFMI) = ComboBox11.SelectedIndex     '録画フレームレート

        If RadioButs(20).Checked = True Then                    '駐車間
            bytSetUp_Update(DEF_UOF_PARKIN) = 1
        Else
            bytSetUp_Update(DEF_UOF_PARKIN) = 0
        End If

        ' Here the 1 is always added, so this field is never written as 0.
        bytSetUp_Update(DEF_UOF_RECSZP) = CByte(ComboBox13.SelectedIndex) + 1     '記録モード
        If ComboBox14.SelectedIndex = 1 Then
            bytSetUp_Update(DEF_UOF_RECFMP) = CByte(ComboBox14.SelectedIndex) + 1 '録画フレームレート
        Else
            bytSetUp_Update(DEF_UOF_RECFMP) = ComboBox14.SelectedIndex     '録画フレームレート
        End If


        If RadioButs(16).Checked = True Then                    'SREC　ON
            bytSetUp_Update(DEF_UOF_SREONP) = 1
        Else
            bytSetUp_Update(DEF_UOF_SREONP) = 0
        End If

        bytSetUp_Update(DEF_UOF_SHKLVP) = ComboBox15.SelectedIndex  '衝撃レベル P
        bytSetUp_Update(DEF_UOF_CANTMO) = ComboBox16.SelectedIndex  'イベント検知後アイドル状態
        bytSetUp_Update(DEF_UOF_CANTMI) = ComboBox17.SelectedIndex  '録画データの最大時間
        bytSetUp_Update(DEF_UOF_MAXTIM) = ComboBox18.SelectedIndex  '記録データの最大数
        bytSetUp_Update(DEF_UOF_PAKVAL) = ComboBox19.SelectedIndex  '駐車間録画のバッテリー停止電圧
        bytSetUp_Update(DEF_UOF_PAKARA) = ComboBox20.SelectedIndex  '記録モードの録画領域
        '外部入力i/f設定
        bytSetUp_Update(DEF_UOF_EXTSET) = ComboBox21.SelectedIndex
        If RadioButs(18).Checked = True Then                    '外部入力i/f　0
            bytSetUp_Update(DEF_UOF_EXTINT) = 1
        Else
            bytSetUp_Update(DEF_UOF_EXTINT) = 0
        End If
        'i/f動作設定
        bytSetUp_Update(DEF_UOF_EXTEVT) = ComboBox22.SelectedIndex

    End Sub

    ''' <summary>
    ''' 設定-書庫名格納
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrSubSet_Output_SdName()

        'テキストボックス
        Dim strValue As String
        ' The array declared with bound 500 has 501 bytes. Only 500 are copied, so the last byte
        ' stays 0.
        Dim bytName(500) As Byte

        'ムーブディテクト情報の表示
        Buffer.BlockCopy(bytSetUp, DEF_UOF_SDNADR, bytName, 0, 500)

        ''格納されている文字を取り出す(Byte⇒String)
        strValue = System.Text.Encoding.Unicode.GetString(bytName)
        ' GetString does not stop at a null, so unused space after the name comes through as
        ' trailing null characters in the text.
        txtSdName.Text = strValue

        'セーブ用バックアップに設定しておく
        strSave_SdName = txtSdName.Text

        ' Erase sets the local array to Nothing.
        Erase bytName
    End Sub

    ''' <summary>
    ''' 設定-書庫名格納
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrSubGet_Input_SdName()

        'テキストボックス
        Dim strValue As String
        ' Both the clearing and the copy use bytName.Length, so 501 zero bytes starting at
        ' DEF_UOF_SDNADR are written. This keeps a shorter new name from leaving old characters
        ' behind.
        Dim bytName(500) As Byte
        Dim bytWork As Byte()        'Unicode文字列を保持

        '初期化(Unicodeのゼロ文字ならNullコード(00)が並ぶはず)
        Array.Clear(bytName, 0, bytName.Length)
        Buffer.BlockCopy(bytName, 0, bytSetUp_Update, DEF_UOF_SDNADR, bytName.Length)

        Erase bytName

        'UTF16の文字列をByte配列に取り出す
        If mLenB(txtSdName.Text) <= &H20 Then

            ' The limit is &H20 = 32 bytes counted in Shift_JIS, but the name is stored as UTF-16.
            ' For example, "ABC" counts as 3 bytes and is stored as 6.
            strValue = txtSdName.Text
            bytWork = System.Text.Encoding.Unicode.GetBytes(strValue)
        Else
            ' Longer text is cut to its first 32 Shift_JIS bytes. If the cut splits a double-byte
            ' character, the decoded prefix no longer matches the start of the text, and 31 bytes
            ' are used instead.
            strValue = mMidB(txtSdName.Text, 0, &H20)
            '文字型に戻してから書庫名長を超えていないかを調べ
            If Not txtSdName.Text.StartsWith(strValue, StringComparison.Ordinal) Then
                strValue = mMidB(txtSdName.Text, 0, &H1F)
            End If
            bytWork = System.Text.Encoding.Unicode.GetBytes(strValue)
        End If
        ' Only bytWork.Length bytes are written. The rest of the area keeps the zeros written
        ' above.
        Buffer.BlockCopy(bytWork, 0, bytSetUp_Update, DEF_UOF_SDNADR, bytWork.Length)
    End Sub

    ''' <summary>
    ''' ユニットメタデータ-ユニットバージョン情報メイン格納
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrSubSet_Output_MainVersion()

        'テキストボックス
        Dim strValue As String = ""
        ' The two version bytes are read in reverse order and printed as hex. For example, bytes
        ' {&H05, &H01} display as "01.05".
        Dim bytVer(1) As Byte        'バージョン情報を保持

        'バージョン情報の表示
        Buffer.BlockCopy(bytSetUp, DEF_UOF_SOFTMAINVERSION, bytVer, 0, 2)

        '16進数から文字型に変換
        For i As Integer = bytVer.Length - 1 To 0 Step -1
            strValue &= String.Format("{0:X2}", bytVer(i))
            If i = 1 Then
                strValue &= "."
            End If
        Next

        Label37.Text = strValue
        Erase bytVer

    End Sub

    ''' <summary>
    ''' ANSIに相当する 1バイト文字列長を返す
    ''' </summary>
    ''' <param name="stTarget">調べる文字列</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function mLenB(ByVal stTarget As String) As Integer
        ' Shift_JIS counts ASCII as one byte and full-width characters as two, so "AあB" gives 4.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' VB6のMidBに相当する関数
    ''' </summary>
    ''' <param name="stTarget">取り出し元の文字列</param>
    ''' <param name="iStart">取り出し開始位置</param>
    ''' <param name="iByteSize">取り出すバイト数</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function mMidB(ByVal stTarget As String, ByVal iStart As Integer, ByVal iByteSize As Integer) As String

        ' iStart and iByteSize are byte positions in the Shift_JIS encoding. A slice that ends
        ' inside a double-byte character decodes to a different final character, which is what the
        ' StartsWith check in PrSubGet_Input_SdName detects.
        Dim sjisEnc As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim bytesUnicode As Byte() = sjisEnc.GetBytes(stTarget)
        ' If iStart + iByteSize is beyond the encoded length, GetString throws. The only caller
        ' reaches this after the byte length is known to exceed 32.
        Return sjisEnc.GetString(bytesUnicode, iStart, iByteSize)
    End Function

    ''' <summary>
    '''Ｘボタン押下(閉じる)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Btn_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub

    #Region "設定変更部"
    ''' <summary>
    '''手動走行距離クリア
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BtnClrOdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClrOdd.Click
        Dim bytDataw() As Byte
        ReDim bytDataw(-1)
        ' The display shows zero at once, but the stored odometer bytes are cleared only when
        ' PrSubDspGetUpdate sees blnOddCls.
        Label19.Text = "0.00 Km"
        blnOddCls = True
    End Sub


    ''' <summary>
    '''CheckButton　全て共有イベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub ChkButs_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim intIndex As Integer

        '================================================
        '共通設定
        '================================================
        For intIndex = 0 To ChkButs.Length - 1
            ' Checking a box selects item 1 and enables the paired combo. Unchecking it selects
            ' item 0 and disables the combo, so index 0 always means the feature is off.
            If ChkButs(intIndex).Equals(sender) Then
                If ChkButs(intIndex).Checked = True Then
                    CmbBoxs(intIndex).SelectedIndex = 1
                    CmbBoxs(intIndex).Enabled = True
                Else
                    ' Setting index 0 also raises CmbBoxs_SelectedValueChanged, which sets the
                    ' same disabled, unchecked state again.
                    CmbBoxs(intIndex).SelectedIndex = 0
                    CmbBoxs(intIndex).Enabled = False
                End If
            End If
        Next

    End Sub

    Private Sub CmbBoxs_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intIndex As Integer


        '================================================
        '共通設定
        '================================================
        For intIndex = 0 To CmbBoxs.Length - 1
            ' Picking item 0 in a paired combo turns the feature off the same way unchecking
            ' would.
            If CmbBoxs(intIndex).Equals(sender) Then
                If CmbBoxs(intIndex).SelectedIndex = 0 Then
                    CmbBoxs(intIndex).Enabled = False
                    ChkButs(intIndex).Checked = False
                End If
            End If
        Next

    End Sub

    ''' <summary>
    '''RadioButton　全て共有イベント
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RadioButs_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        ' intIndex is used after the loop. Exit For leaves it at the clicked button. If nothing
        ' matches, it ends at RadioButs.Length (22), which no case below matches, so the flow
        ' reaches the later checks.
        Dim intIndex As Integer
        ' This records that the click switched on the alarm threshold automatically, so answering
        ' No at the prompt can undo it.
        Dim blnAlmSet As Boolean = False

        '================================================
        'ラジオボタン(共通_イベント設定)
        '================================================
        For intIndex = 0 To RadioButs.Length - 1

            '----------------------------------------------------
            'ラジオボタンのグループ選択。偶数:ON	奇数:OFF
            'ON <=> OFF
            '----------------------------------------------------
            If RadioButs(intIndex).Equals(sender) Then
                If RadioButs(intIndex).Checked = True Then
                    If intIndex Mod 2 = 0 Then
                        RadioButs(intIndex).ForeColor = SystemColors.Control
                        RadioButs(intIndex + 1).ForeColor = Color.Gray
                        If intIndex = 2 Then                'ONになるのは衝撃検知時
                            ComboBox1.Enabled = True
                        ElseIf intIndex = 4 Then
                            ' Turning the SP event ON also enables the alarm threshold and selects
                            ' item 10 if it was off, so CmbBoxs(4) needs at least 11 items.
                            If ChkButs(4).Checked = False Then
                                blnAlmSet = True
                                ChkButs(4).Checked = True
                                CmbBoxs(4).SelectedIndex = 10
                                CmbBoxs(4).Enabled = True
                            End If
                        ElseIf intIndex = 20 Then
                            ' Toggling the parking pair resets the recording-area combo to its
                            ' value in the originally loaded data.
                            ComboBox20.SelectedIndex = bytSetUp(DEF_UOF_PAKARA)
                        End If
                        Exit For
                    Else
                        RadioButs(intIndex).ForeColor = SystemColors.Control
                        RadioButs(intIndex - 1).ForeColor = Color.Gray
                        ' An OFF click is refused when RadioButs 1, 3, 5 and 7 are all checked,
                        ' that is, when all four of the first settings would be OFF. The ON button
                        ' is re-checked instead.
                        If PrSubChkRadioButs_AllOff(intIndex) = True Then
                            MessageBox.Show("再生設定をすべてOFFすることはできません。", "注意", _
                                            MessageBoxButtons.OK, _
                                            MessageBoxIcon.Warning, _
                                            MessageBoxDefaultButton.Button1)
                            RadioButs(intIndex).ForeColor = Color.Gray
                            RadioButs(intIndex - 1).ForeColor = SystemColors.Control
                            ' Setting Checked in code does not raise Click, so this revert does
                            ' not re-enter the handler.
                            RadioButs(intIndex - 1).Checked = True
                            Exit Sub
                        End If
                        If intIndex = 21 Then
                            ComboBox20.SelectedIndex = bytSetUp(DEF_UOF_PAKARA)
                        End If
                        Exit For
                    End If
                End If
            End If
        Next

        '-------------------------------------------
        '変更前の設定の場合のチェック
        '-------------------------------------------
        If intIndex >= 8 And intIndex < 20 Then
            ' Pairs 8 to 19 change without any confirmation prompt.
            Return
        Else
            Select Case intIndex
                Case 20
                    ' Clicking the side that already matches the original data returns without a
                    ' prompt. For example, stored parking 1 followed by a click on button 20
                    ' returns here.
                    If bytSetUp(DEF_UOF_PARKIN) = 1 Then
                        Return
                    End If
                Case 21
                    If bytSetUp(DEF_UOF_PARKIN) = 0 Then
                        Return
                    End If
                Case Else
                    ' For pairs 0 to 7, an ON click returns when the stored byte is 1, and an OFF
                    ' click returns when it is 0.
                    If intIndex Mod 2 = 0 Then
                        Select Case intIndex
                            Case 0
                                If bytSetUp(DEF_UOF_SWEVST) = 1 Then
                                    Return
                                End If
                            Case 2
                                If bytSetUp(DEF_UOF_SHEVST) = 1 Then
                                    Return
                                End If
                            Case 4
                                If bytSetUp(DEF_UOF_SPEVST) = 1 Then
                                    Return
                                End If
                            Case 6
                                If bytSetUp(DEF_UOF_ALLREC) = 1 Then
                                    Return
                                End If
                        End Select
                    Else
                        Select Case intIndex
                            Case 1
                                If bytSetUp(DEF_UOF_SWEVST) = 0 Then
                                    Return
                                End If
                            Case 3
                                If bytSetUp(DEF_UOF_SHEVST) = 0 Then
                                    Return
                                End If
                            Case 5
                                If bytSetUp(DEF_UOF_SPEVST) = 0 Then
                                    Return
                                End If
                            Case 7
                                If bytSetUp(DEF_UOF_ALLREC) = 0 Then
                                    Return
                                End If
                        End Select
                    End If
            End Select
        End If

        ' When the cached value is 1, the change is kept without a prompt and byte 4 is not
        ' marked.
        If intAllDataZero = 1 Then

            If intIndex = 3 Then
                ComboBox1.Enabled = False
            End If
            Return

        End If

        '-------------------------------------------
        '設定初期化の確認
        '-------------------------------------------
        If (MessageBox.Show("設定変更を行うと録画データが消去されます。", "注意", _
                            MessageBoxButtons.YesNo, _
                            MessageBoxIcon.Warning, _
                            MessageBoxDefaultButton.Button2) _
                = Windows.Forms.DialogResult.Yes) Then
            ' Confirming writes &H55 into byte 4 of the update copy, the same value that makes
            ' Load close the form if it is found in byte 4.
            bytSetUp_Update(4) = &H55
            If intIndex = 3 Then
                ComboBox1.Enabled = False
            End If
        Else
            ' Declining re-checks the other button of the pair and restores its colours, which
            ' undoes the click.
            If intIndex = 20 Then
                RadioButs(21).Checked = True
                RadioButs(21).ForeColor = SystemColors.Control
                RadioButs(20).ForeColor = Color.Gray
            ElseIf intIndex = 21 Then
                RadioButs(20).Checked = True
                RadioButs(20).ForeColor = SystemColors.Control
                RadioButs(21).ForeColor = Color.Gray
            Else
                If intIndex Mod 2 = 0 Then
                    RadioButs(intIndex + 1).Checked = True
                    RadioButs(intIndex + 1).ForeColor = SystemColors.Control
                    RadioButs(intIndex).ForeColor = Color.Gray
                Else
                    RadioButs(intIndex - 1).Checked = True
                    RadioButs(intIndex - 1).ForeColor = SystemColors.Control
                    RadioButs(intIndex).ForeColor = Color.Gray
                End If
            End If
            If intIndex = 2 Then                'OFFになるのは衝撃検知時
                ComboBox1.Enabled = False
            End If
            If blnAlmSet Then
                ' Index 0 makes CmbBoxs_SelectedValueChanged disable the combo and uncheck
                ' ChkButs(4), which reverses the automatic alarm setting.
                CmbBoxs(4).SelectedIndex = 0
            End If
        End If

    End Sub

    ''' <summary>
    ''' ラジオボタン変更時の全OFFをチェック
    ''' </summary>
    ''' <param name="pintNo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrSubChkRadioButs_AllOff(ByVal pintNo As Integer) As Boolean
        ' The function returns True only when the four OFF buttons 1, 3, 5 and 7 are all checked.
        ' The button just clicked is already checked when this is called.
        PrSubChkRadioButs_AllOff = False

        'SpeedEvent
        For i As Integer = 1 To 7 Step 2
            If RadioButs(i).Checked = False Then
                Exit Function
            End If
        Next

        PrSubChkRadioButs_AllOff = True

    End Function

    ''' <summary>
    ''' 設定保護パスワード設定_クリック時
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub BtnSetPass_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSetPass.Click

        '保護ＩＤパスワード入力用フォームの設定
        With SetUp_PW_Set

            ' FrmID works through the SetUp_PW_Set fields, so they are reset before the dialog
            ' opens and read after it closes.
            .blnPwInOK = False          'リセット
            .PassKey = &HFFFF           'パスワード 初期化

            Me.Enabled = False
            FrmID.ShowDialog()          '設定保護パスワード 入力確認画面 オープン
            Me.Enabled = True
            ' A new dialog is opened for each click, and this one is disposed once it returns.
            FrmID.Dispose()

            'パスワード 初期化
            .PassKey = 0

            Dim wkdt As Byte
            Dim wkint As UInt32
            Dim bytSetUp_PW() As Byte

            ' Nothing is changed unless the dialog set blnPwInOK.
            If .blnPwInOK Then
                ' A bound of 512 gives 513 bytes, which are copied out of the original data
                ' starting at DEF_UOF_PASADR.
                ReDim bytSetUp_PW(512)

                'データ保管
                Buffer.BlockCopy(bytSetUp, DEF_UOF_PASADR, bytSetUp_PW, 0, bytSetUp_PW.Length)

                '固有データの更新
                wkint = BitConverter.ToUInt32(bytSetUp, 31732)    '31732:D4
                ' Three 32-bit words from fixed offsets of bytSetUp are XORed together. Their
                ' result is then mixed with bytes from the buffer after the random fill below.
                wkint = wkint Xor BitConverter.ToUInt32(bytSetUp, 31636)    '31636:D34
                wkint = wkint Xor BitConverter.ToUInt32(bytSetUp, 31432)    '31432:Vin

                ' Bytes 404, 200, 20, 21, 302, 22, 110 and 234 are read only after this call, so
                ' it must run before any of them are used.
                PrSubSetRandomVal(bytSetUp_PW)      '乱数

                Dim bytrnd As Byte()          '乱数
                ReDim bytrnd(-1)

                wkint = wkint Xor BitConverter.ToUInt32(bytSetUp_PW, 404)     '+4
                wkint = wkint Xor BitConverter.ToUInt32(bytSetUp_PW, 200)     '+16
                ' The mixed word goes into bytes 500 to 503. The four bytes from offset 31736
                ' follow it in bytes 504 to 507.
                Buffer.BlockCopy(BitConverter.GetBytes(wkint), 0, bytSetUp_PW, 500, 4)      '検証符号 32bit 500 +Rnd

                wkint = BitConverter.ToUInt32(bytSetUp, 31736)    '31736:FRMに入力された所P-Code
                Buffer.BlockCopy(BitConverter.GetBytes(wkint), 0, bytSetUp_PW, 504, 4)      '検証符号 32bit 504

                '同意カウンタセット
                wkint = 128
                ' 128 is written little-endian into bytes 0 to 3 of the buffer.
                Buffer.BlockCopy(BitConverter.GetBytes(wkint), 0, bytSetUp_PW, 0, 4)        '32bit

                'パスワードフラグ設定
                wkdt = SetUp_PW_Set.PWOnOff
                wkdt = wkdt Xor bytSetUp_PW(20)     '+1
                ' The flag byte is PWOnOff XORed with buffer bytes 20 and 21. Byte 21 is the
                ' shared mask for every value below and is never overwritten here.
                bytSetUp_PW(DEF_UOF_SWEVST) = wkdt Xor bytSetUp_PW(21)

                ' The four password bytes are encoded only when PWOnOff is &H55. Each is XORed
                ' with its own buffer byte and with byte 21, and then stored at its own index.
                If SetUp_PW_Set.PWOnOff = &H55 Then

                    'パスワード１
                    wkdt = SetUp_PW_Set.PWord01
                    wkdt = wkdt Xor bytSetUp_PW(302)    '+14
                    bytSetUp_PW(118) = wkdt Xor bytSetUp_PW(21)     'O1

                    '*********************************************

                    'パスワード2
                    wkdt = SetUp_PW_Set.PWord02
                    wkdt = wkdt Xor bytSetUp_PW(22)     '+3
                    bytSetUp_PW(219) = wkdt Xor bytSetUp_PW(21)             'O2

                    '*********************************************
                    'パスワード3
                    wkdt = SetUp_PW_Set.PWord03
                    wkdt = wkdt Xor bytSetUp_PW(110)    '+21
                    bytSetUp_PW(444) = wkdt Xor bytSetUp_PW(21)             'O3

                    '*********************************************
                    'パスワード4
                    wkdt = SetUp_PW_Set.PWord04
                    wkdt = wkdt Xor bytSetUp_PW(234)    '+9
                    bytSetUp_PW(455) = wkdt Xor bytSetUp_PW(21)             'O4

                End If

                'データコピー
                Buffer.BlockCopy(bytSetUp_PW, 0, bytSetUp_Update, DEF_UOF_PASADR, bytSetUp_PW.Length)

                ' The button is disabled after a successful entry, so the password block can be
                ' rewritten only once per opening of the form.
                BtnSetPass.Enabled = False

            End If
        End With
    End Sub
    #End Region


End Class
