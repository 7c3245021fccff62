''' <summary>
''' 画面・データ処理で共通に使う定数と列挙体
''' </summary>
Public Module ModuleCommon

    ''' <summary>
    ''' Single-bit mask for bit 4 (value 16); DEF_BIT7 likewise masks bit 7 (value 128).
    ''' </summary>
    Public Const DEF_BIT4 As UInteger = &H10UI
    Public Const DEF_BIT7 As UInteger = &H80UI
    Public Const DEF_ENDER As UInteger = &H11223344UI        'データ終端コード

    ''' <summary>データ種別（カテゴリ番号）</summary>
    Public Enum eType
        ''' <summary>
        ''' Values match the event states that pick PuSubMkAvi's thumbnail folder: 0 Al, 1 Sw, 2 Ev,
        ''' 3 Sp, 6 Pa, 7 Pe; numbers 4 and 5 are not assigned.
        ''' </summary>
        Per = 0         '常時
        Sw = 1          'スイッチ
        Eve = 2         'イベント
        Sp = 3          '速度
        Pa = 6          '駐車常時
        Pe = 7          '駐車衝撃
    End Enum

    ''' <summary>機種（setup.dat の機種コード）</summary>
    Public Enum eModel
        ''' <summary>
        ''' PuSubMkAvi compares the model with the literal 4 to choose 1024-byte block headers and
        ''' its trailing marker.
        ''' </summary>
        SWR2000 = 4
    End Enum

    ''' <summary>サブワーカースレッドの状態</summary>
    Public Enum eBgw_Sub
        End01 = 1
    End Enum

    ''' <summary>再生モード</summary>
    Public Enum PlayMode
        ALL_DATA = 0
        SINGLE_DATA = 1
    End Enum

    Public Enum int1000SetMode
        FirstDisplay = 0
    End Enum

    Public Enum int1000Camera
        Rear = 1
    End Enum

End Module
