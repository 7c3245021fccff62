''' <summary>Reaches the program's private members the way its own code calls them.</summary>
Public Module Helpers

    Private Const AnyMember As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static

    Public Function Field(target As Object, name As String) As Object
        'WithEvents fields are kept under "_" and their name.
        Dim t As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Dim fi As FieldInfo = If(t.GetField(name, AnyMember), t.GetField("_" & name, AnyMember))
        Return fi.GetValue(If(TypeOf target Is Type, Nothing, target))
    End Function

    Public Function CallPrivate(target As Object, name As String, ParamArray args() As Object) As Object
        Dim t As Type = If(TypeOf target Is Type, DirectCast(target, Type), target.GetType())
        Return t.GetMethod(name, AnyMember).Invoke(If(TypeOf target Is Type, Nothing, target), args)
    End Function

    'The ApTemp folders of the temp folder, with the NowLoading placeholder, as the start makes them.
    Public Sub MakeApTemp(f As Object, temp As String)
        For Each d In {"Al", "Sw", "Ev", "Sp", "Pa", "Pe"}
            Directory.CreateDirectory(temp & "ApTemp\" & d)
        Next
        CallPrivate(f, "PrSubMakeResourceData", temp & "ApTemp\", "NowLoading.jpg")
    End Sub

    'frmMakeLog and FrmConfig_PC read the default Frm_Main. Its view timer is on from the designer
    'until Load, so it must not stay to tick into later tests.
    Public Sub DisposeDefaultMain()
        Dim main As Form = Field(CallPrivate(GetType(PRO4View.Frm_Main).Assembly.GetType("PRO4View.My.MyProject"), "get_Forms"), "m_Frm_Main")
        If main Is Nothing Then Return
        DirectCast(Field(main, "Timer_View"), Timer).Enabled = False
        main.Dispose()
    End Sub

End Module
