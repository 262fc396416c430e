''' <summary>
''' Provides numbered update steps, each of which calls one Meta_Data button handler directly with
''' Nothing for sender and event arguments and reports the outcome as a Boolean. Steps 1 to 6 return
''' True once the handler returns, whatever it did; steps 7 to 10 do nothing and return False.
''' </summary>
Module mdlStepByStepUpdation
    Public CalledFromFrmMain As Boolean = False
    Public vMDFolderPath As String = ""
    Public vLastUpdationDate As String = ""
    Public HideControlBox As Boolean = False
    Public ShowGraphics2 As Boolean = False
    Public TextMain As String = ""
    Public TextSub As String = ""
    Public TextCenter As String = ""

    Public Function Step1() As Boolean
        ' The handlers are called as plain methods, so they must cope with a Nothing sender and
        ' event argument.
        Meta_Data.Button1_Click(Nothing, Nothing)
        Return True
    End Function
    Public Function Step2() As Boolean
        Meta_Data.Button6_Click(Nothing, Nothing)
        Return True
    End Function
    Public Function Step3() As Boolean
        Meta_Data.Button7_Click(Nothing, Nothing)
        Return True

    End Function
    Public Function Step4() As Boolean
        Meta_Data.Button4_Click(Nothing, Nothing)

        Return True
    End Function
    Public Function Step5() As Boolean
        ' Only steps 5 and 6 hide the form before running their handler.
        Meta_Data.Visible = False
        Meta_Data.Button2_Click(Nothing, Nothing)
        Return True

    End Function
    Public Function Step6() As Boolean
        Meta_Data.Visible = False
        Meta_Data.Button8_Click(Nothing, Nothing)
        Return True
    End Function
    ''' <summary>
    ''' Returns False without acting, as steps 8 to 10 also do.
    ''' </summary>
    Public Function Step7() As Boolean
        Return False
    End Function
    Public Function Step8() As Boolean
        Return False
    End Function
    Public Function Step9() As Boolean
        Return False
    End Function
    Public Function Step10() As Boolean
        Return False
    End Function
End Module
