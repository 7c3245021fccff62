' Declares a Windows Forms form: its child controls and component container, a block of private
' integer constants, two byte arrays, scalar state fields and typed control arrays declared
' without bounds. Dispose releases the component container and then the base form. The constructor
' only calls InitializeComponent. The control fields are WithEvents, so any Handles-based event
' handlers follow whichever instance is assigned to each field.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class FrmConfig_Pr4
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing when no container was created, so this check avoids a null
            ' call; when disposing is False (a finalizer path), managed components are left
            ' untouched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' This is in Finally so that the base Form is always disposed, even if disposing the
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Assigning a new control to any of these WithEvents fields detaches the handlers from the old
    ''' instance and attaches them to the new one, so a replaced control keeps its Handles-based
    ''' events.
    ''' </summary>
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel35 As Panel
    Friend WithEvents Panel33 As Panel
    Friend WithEvents ComboBox22 As ComboBox
    Friend WithEvents Label35 As Label
    Friend WithEvents Panel32 As Panel
    Friend WithEvents RadioButton20 As RadioButton
    Friend WithEvents RadioButton19 As RadioButton
    Friend WithEvents Label34 As Label
    Friend WithEvents Panel29 As Panel
    Friend WithEvents ComboBox19 As ComboBox
    Friend WithEvents Label31 As Label
    Friend WithEvents Panel28 As Panel
    Friend WithEvents ComboBox18 As ComboBox
    Friend WithEvents Label30 As Label
    Friend WithEvents Panel30 As Panel
    Friend WithEvents ComboBox20 As ComboBox
    Friend WithEvents Label32 As Label
    Friend WithEvents Panel26 As Panel
    Friend WithEvents ComboBox16 As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents Panel31 As Panel
    Friend WithEvents ComboBox21 As ComboBox
    Friend WithEvents Label33 As Label
    Friend WithEvents Panel25 As Panel
    Friend WithEvents ComboBox15 As ComboBox
    Friend WithEvents Label27 As Label
    Friend WithEvents Panel27 As Panel
    Friend WithEvents ComboBox17 As ComboBox
    Friend WithEvents Label29 As Label
    Friend WithEvents Panel24 As Panel
    Friend WithEvents RadioButton18 As RadioButton
    Friend WithEvents RadioButton17 As RadioButton
    Friend WithEvents Label26 As Label
    Friend WithEvents Panel22 As Panel
    Friend WithEvents ComboBox13 As ComboBox
    Friend WithEvents Label24 As Label
    Friend WithEvents Panel23 As Panel
    Friend WithEvents ComboBox14 As ComboBox
    Friend WithEvents Label25 As Label
    Friend WithEvents Panel19 As Panel
    Friend WithEvents ComboBox10 As ComboBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Panel20 As Panel
    Friend WithEvents ComboBox11 As ComboBox
    Friend WithEvents Label22 As Label
    Friend WithEvents btnPage As Button
    Friend WithEvents Panel36 As Panel
    Friend WithEvents RadioButton22 As RadioButton
    Friend WithEvents RadioButton21 As RadioButton
    Friend WithEvents Label36 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label37 As Label

    ''' <summary>
    ''' 8388607 equals &amp;H7FFFFF, the largest value that fits in 23 bits.
    ''' </summary>
    Private Const DEF_UOF_FILESIZE As Integer = 8388607
    Private Const DEF_UOF_PCDCLR As Integer = 4
    Private Const DEF_UOF_PULCHG As Integer = 5
    Private Const DEF_UOF_PCPCHG As Integer = 6
    Private Const DEF_UOF_PCINIT As Integer = 7
    Private Const DEF_UOF_FLREPR As Integer = 8
    Private Const DEF_UOF_PCSCNT As Integer = 24
    Private Const DEF_UOF_SWEVST As Integer = 25
    Private Const DEF_UOF_SHEVST As Integer = 26
    Private Const DEF_UOF_SHKLEV As Integer = 27
    Private Const DEF_UOF_SPEVST As Integer = 28
    Private Const DEF_UOF_ALLREC As Integer = 29
    Private Const DEF_UOF_RECSIZ As Integer = 30
    Private Const DEF_UOF_RECFLM As Integer = 31
    Private Const DEF_UOF_SRECON As Integer = 32
    Private Const DEF_UOF_VOLSET As Integer = 33
    Private Const DEF_UOF_CPULST As Integer = 34
    Private Const DEF_UOF_LEDSET As Integer = 35
    Private Const DEF_UOF_12TSET As Integer = 36
    Private Const DEF_UOF_12TANA As Integer = 37
    Private Const DEF_UOF_OILCHG As Integer = 38
    Private Const DEF_UOF_OILANA As Integer = 39
    Private Const DEF_UOF_OILODO As Integer = 40
    Private Const DEF_UOF_SAFEST As Integer = 44
    Private Const DEF_UOF_GPSANA As Integer = 45
    Private Const DEF_UOF_SPDALM As Integer = 46
    Private Const DEF_UOF_ECOMOD As Integer = 47
    Private Const DEF_UOF_RECSZI As Integer = 76
    Private Const DEF_UOF_RECFMI As Integer = 77
    Private Const DEF_UOF_PARKIN As Integer = 78
    Private Const DEF_UOF_RECSZP As Integer = 79
    Private Const DEF_UOF_RECFMP As Integer = 80
    Private Const DEF_UOF_SREONP As Integer = 81
    Private Const DEF_UOF_SHKLVP As Integer = 82
    Private Const DEF_UOF_CANTMO As Integer = 83
    Private Const DEF_UOF_CANTMI As Integer = 84
    Private Const DEF_UOF_MAXTIM As Integer = 85
    Private Const DEF_UOF_PAKVAL As Integer = 86
    Private Const DEF_UOF_PAKARA As Integer = 87
    Private Const DEF_UOF_EXTSET As Integer = 88
    Private Const DEF_UOF_EXTINT As Integer = 89
    Private Const DEF_UOF_EXTEVT As Integer = 90

    Private Const DEF_UOF_CARPUL As Integer = 31073  '車速パルス数(2byte)'17.2.21

    ''' <summary>
    ''' The &amp; suffix makes these Long hexadecimal literals, but each value fits in Integer (for
    ''' example, &amp;H7980&amp; is 31104), so the Integer constants hold them unchanged.
    ''' </summary>
    Private Const DEF_UOF_SOFTMAINVERSION As Integer = &H7980&

    Private Const DEF_UOF_PASADR As Integer = &H7A00&
    Private Const DEF_UOF_LOGADR As Integer = &H7C00&
    Private Const DEF_UOF_SDNADR As Integer = &HA200&

    ''' <summary>
    ''' Both byte arrays start as Nothing, so any code that indexes them must first assign or ReDim
    ''' them, or a NullReferenceException follows.
    ''' </summary>
    Private bytSetUp() As Byte
    Private bytSetUp_Update() As Byte

    Private intStatus As Integer

    Private intCloseNo As Integer
    Private blnEvCancel As Boolean
    Private strSave_SdName As String

    ''' <summary>
    ''' These typed control arrays have no bounds and stay Nothing until assigned, so indexing them
    ''' first throws NullReferenceException.
    ''' </summary>
    Private RadioButs() As RadioButton
    Private Labels() As Label
    Private Buttons() As Button
    Private ChkButs() As CheckBox
    Private CmbBoxs() As ComboBox

    Private intDrvSize As Integer
    Private blnOddCls As Boolean

    Private intAllDataZero As Integer

    ''' <summary>
    ''' The constructor does nothing beyond InitializeComponent, so the other fields keep their
    ''' defaults after construction: Integers 0, Booleans False, and the String and arrays Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
