'------------------------------------------------------------------------------
' Strongly typed access to My/Resources.resx.
' The pictures the form names are blank 16x16 placeholder images.
'------------------------------------------------------------------------------
Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property C0() As String
            Get
                Return ResourceManager.GetString("C0")
            End Get
        End Property

        Friend ReadOnly Property C1() As String
            Get
                Return ResourceManager.GetString("C1")
            End Get
        End Property

        Friend ReadOnly Property C2() As String
            Get
                Return ResourceManager.GetString("C2")
            End Get
        End Property

        Friend ReadOnly Property C3() As String
            Get
                Return ResourceManager.GetString("C3")
            End Get
        End Property

        Friend ReadOnly Property C4() As String
            Get
                Return ResourceManager.GetString("C4")
            End Get
        End Property

        Friend ReadOnly Property C5() As String
            Get
                Return ResourceManager.GetString("C5")
            End Get
        End Property

        Friend ReadOnly Property C6() As String
            Get
                Return ResourceManager.GetString("C6")
            End Get
        End Property

        Friend ReadOnly Property C7() As String
            Get
                Return ResourceManager.GetString("C7")
            End Get
        End Property

        Friend ReadOnly Property C8() As String
            Get
                Return ResourceManager.GetString("C8")
            End Get
        End Property

        Friend ReadOnly Property C9() As String
            Get
                Return ResourceManager.GetString("C9")
            End Get
        End Property

        Friend ReadOnly Property C10() As String
            Get
                Return ResourceManager.GetString("C10")
            End Get
        End Property

        Friend ReadOnly Property C11() As String
            Get
                Return ResourceManager.GetString("C11")
            End Get
        End Property

        Friend ReadOnly Property C12() As String
            Get
                Return ResourceManager.GetString("C12")
            End Get
        End Property

        Friend ReadOnly Property C13() As String
            Get
                Return ResourceManager.GetString("C13")
            End Get
        End Property

        Friend ReadOnly Property C14() As String
            Get
                Return ResourceManager.GetString("C14")
            End Get
        End Property

        Friend ReadOnly Property C15() As String
            Get
                Return ResourceManager.GetString("C15")
            End Get
        End Property

        Friend ReadOnly Property C16() As String
            Get
                Return ResourceManager.GetString("C16")
            End Get
        End Property

        Friend ReadOnly Property C17() As String
            Get
                Return ResourceManager.GetString("C17")
            End Get
        End Property

        Friend ReadOnly Property C18() As String
            Get
                Return ResourceManager.GetString("C18")
            End Get
        End Property

        Friend ReadOnly Property C19() As String
            Get
                Return ResourceManager.GetString("C19")
            End Get
        End Property

        Friend ReadOnly Property C20() As String
            Get
                Return ResourceManager.GetString("C20")
            End Get
        End Property

        Friend ReadOnly Property C21() As String
            Get
                Return ResourceManager.GetString("C21")
            End Get
        End Property

        Friend ReadOnly Property C22() As String
            Get
                Return ResourceManager.GetString("C22")
            End Get
        End Property

        Friend ReadOnly Property C23() As String
            Get
                Return ResourceManager.GetString("C23")
            End Get
        End Property

        Friend ReadOnly Property C24() As String
            Get
                Return ResourceManager.GetString("C24")
            End Get
        End Property

        Friend ReadOnly Property C25() As String
            Get
                Return ResourceManager.GetString("C25")
            End Get
        End Property

        Friend ReadOnly Property C26() As String
            Get
                Return ResourceManager.GetString("C26")
            End Get
        End Property

        Friend ReadOnly Property C27() As String
            Get
                Return ResourceManager.GetString("C27")
            End Get
        End Property

        Friend ReadOnly Property C28() As String
            Get
                Return ResourceManager.GetString("C28")
            End Get
        End Property

        Friend ReadOnly Property C29() As String
            Get
                Return ResourceManager.GetString("C29")
            End Get
        End Property

        Friend ReadOnly Property C30() As String
            Get
                Return ResourceManager.GetString("C30")
            End Get
        End Property

        Friend ReadOnly Property C31() As String
            Get
                Return ResourceManager.GetString("C31")
            End Get
        End Property

        Friend ReadOnly Property C32() As String
            Get
                Return ResourceManager.GetString("C32")
            End Get
        End Property

        Friend ReadOnly Property C33() As String
            Get
                Return ResourceManager.GetString("C33")
            End Get
        End Property

        Friend ReadOnly Property C34() As String
            Get
                Return ResourceManager.GetString("C34")
            End Get
        End Property

        Friend ReadOnly Property C35() As String
            Get
                Return ResourceManager.GetString("C35")
            End Get
        End Property

        Friend ReadOnly Property C36() As String
            Get
                Return ResourceManager.GetString("C36")
            End Get
        End Property

        Friend ReadOnly Property C37() As String
            Get
                Return ResourceManager.GetString("C37")
            End Get
        End Property

        Friend ReadOnly Property C38() As String
            Get
                Return ResourceManager.GetString("C38")
            End Get
        End Property

        Friend ReadOnly Property C39() As String
            Get
                Return ResourceManager.GetString("C39")
            End Get
        End Property

        Friend ReadOnly Property C40() As String
            Get
                Return ResourceManager.GetString("C40")
            End Get
        End Property

        Friend ReadOnly Property C41() As String
            Get
                Return ResourceManager.GetString("C41")
            End Get
        End Property

        Friend ReadOnly Property C42() As String
            Get
                Return ResourceManager.GetString("C42")
            End Get
        End Property

        Friend ReadOnly Property C43() As String
            Get
                Return ResourceManager.GetString("C43")
            End Get
        End Property

        Friend ReadOnly Property C44() As String
            Get
                Return ResourceManager.GetString("C44")
            End Get
        End Property

        Friend ReadOnly Property C45() As String
            Get
                Return ResourceManager.GetString("C45")
            End Get
        End Property

        Friend ReadOnly Property C46() As String
            Get
                Return ResourceManager.GetString("C46")
            End Get
        End Property

        Friend ReadOnly Property C47() As String
            Get
                Return ResourceManager.GetString("C47")
            End Get
        End Property

        Friend ReadOnly Property C48() As String
            Get
                Return ResourceManager.GetString("C48")
            End Get
        End Property

        Friend ReadOnly Property C49() As String
            Get
                Return ResourceManager.GetString("C49")
            End Get
        End Property

        Friend ReadOnly Property C50() As String
            Get
                Return ResourceManager.GetString("C50")
            End Get
        End Property

        Friend ReadOnly Property C51() As String
            Get
                Return ResourceManager.GetString("C51")
            End Get
        End Property

        Friend ReadOnly Property C52() As String
            Get
                Return ResourceManager.GetString("C52")
            End Get
        End Property

        Friend ReadOnly Property C53() As String
            Get
                Return ResourceManager.GetString("C53")
            End Get
        End Property

        Friend ReadOnly Property C54() As String
            Get
                Return ResourceManager.GetString("C54")
            End Get
        End Property

        Friend ReadOnly Property C55() As String
            Get
                Return ResourceManager.GetString("C55")
            End Get
        End Property

        Friend ReadOnly Property C56() As String
            Get
                Return ResourceManager.GetString("C56")
            End Get
        End Property

        Friend ReadOnly Property C57() As String
            Get
                Return ResourceManager.GetString("C57")
            End Get
        End Property

        Friend ReadOnly Property C58() As String
            Get
                Return ResourceManager.GetString("C58")
            End Get
        End Property

        Friend ReadOnly Property C59() As String
            Get
                Return ResourceManager.GetString("C59")
            End Get
        End Property

        Friend ReadOnly Property C60() As String
            Get
                Return ResourceManager.GetString("C60")
            End Get
        End Property

        Friend ReadOnly Property C61() As String
            Get
                Return ResourceManager.GetString("C61")
            End Get
        End Property

        Friend ReadOnly Property C62() As String
            Get
                Return ResourceManager.GetString("C62")
            End Get
        End Property

        Friend ReadOnly Property C63() As String
            Get
                Return ResourceManager.GetString("C63")
            End Get
        End Property

        Friend ReadOnly Property C64() As String
            Get
                Return ResourceManager.GetString("C64")
            End Get
        End Property

        Friend ReadOnly Property C65() As String
            Get
                Return ResourceManager.GetString("C65")
            End Get
        End Property

        Friend ReadOnly Property C66() As String
            Get
                Return ResourceManager.GetString("C66")
            End Get
        End Property

        Friend ReadOnly Property C67() As String
            Get
                Return ResourceManager.GetString("C67")
            End Get
        End Property

        Friend ReadOnly Property C68() As String
            Get
                Return ResourceManager.GetString("C68")
            End Get
        End Property

        Friend ReadOnly Property C69() As String
            Get
                Return ResourceManager.GetString("C69")
            End Get
        End Property

        Friend ReadOnly Property C70() As String
            Get
                Return ResourceManager.GetString("C70")
            End Get
        End Property

        Friend ReadOnly Property C71() As String
            Get
                Return ResourceManager.GetString("C71")
            End Get
        End Property

        Friend ReadOnly Property C72() As String
            Get
                Return ResourceManager.GetString("C72")
            End Get
        End Property

        Friend ReadOnly Property C73() As String
            Get
                Return ResourceManager.GetString("C73")
            End Get
        End Property

        Friend ReadOnly Property C74() As String
            Get
                Return ResourceManager.GetString("C74")
            End Get
        End Property

        Friend ReadOnly Property C75() As String
            Get
                Return ResourceManager.GetString("C75")
            End Get
        End Property

        Friend ReadOnly Property C76() As String
            Get
                Return ResourceManager.GetString("C76")
            End Get
        End Property

        Friend ReadOnly Property C77() As String
            Get
                Return ResourceManager.GetString("C77")
            End Get
        End Property

        Friend ReadOnly Property C78() As String
            Get
                Return ResourceManager.GetString("C78")
            End Get
        End Property

        Friend ReadOnly Property C79() As String
            Get
                Return ResourceManager.GetString("C79")
            End Get
        End Property

        Friend ReadOnly Property C80() As String
            Get
                Return ResourceManager.GetString("C80")
            End Get
        End Property

        Friend ReadOnly Property C81() As String
            Get
                Return ResourceManager.GetString("C81")
            End Get
        End Property

        Friend ReadOnly Property C82() As String
            Get
                Return ResourceManager.GetString("C82")
            End Get
        End Property

        Friend ReadOnly Property C83() As String
            Get
                Return ResourceManager.GetString("C83")
            End Get
        End Property

        Friend ReadOnly Property C84() As String
            Get
                Return ResourceManager.GetString("C84")
            End Get
        End Property

        Friend ReadOnly Property C85() As String
            Get
                Return ResourceManager.GetString("C85")
            End Get
        End Property

        Friend ReadOnly Property C86() As String
            Get
                Return ResourceManager.GetString("C86")
            End Get
        End Property

        Friend ReadOnly Property C87() As String
            Get
                Return ResourceManager.GetString("C87")
            End Get
        End Property

        Friend ReadOnly Property C88() As String
            Get
                Return ResourceManager.GetString("C88")
            End Get
        End Property

        Friend ReadOnly Property C89() As String
            Get
                Return ResourceManager.GetString("C89")
            End Get
        End Property

        Friend ReadOnly Property C90() As String
            Get
                Return ResourceManager.GetString("C90")
            End Get
        End Property

        Friend ReadOnly Property C91() As String
            Get
                Return ResourceManager.GetString("C91")
            End Get
        End Property

        Friend ReadOnly Property C92() As String
            Get
                Return ResourceManager.GetString("C92")
            End Get
        End Property

        Friend ReadOnly Property C93() As String
            Get
                Return ResourceManager.GetString("C93")
            End Get
        End Property

        Friend ReadOnly Property C94() As String
            Get
                Return ResourceManager.GetString("C94")
            End Get
        End Property

        Friend ReadOnly Property C95() As String
            Get
                Return ResourceManager.GetString("C95")
            End Get
        End Property

        Friend ReadOnly Property C96() As String
            Get
                Return ResourceManager.GetString("C96")
            End Get
        End Property

        Friend ReadOnly Property C97() As String
            Get
                Return ResourceManager.GetString("C97")
            End Get
        End Property

        Friend ReadOnly Property C98() As String
            Get
                Return ResourceManager.GetString("C98")
            End Get
        End Property

        Friend ReadOnly Property C99() As String
            Get
                Return ResourceManager.GetString("C99")
            End Get
        End Property

        Friend ReadOnly Property C100() As String
            Get
                Return ResourceManager.GetString("C100")
            End Get
        End Property

        Friend ReadOnly Property C101() As String
            Get
                Return ResourceManager.GetString("C101")
            End Get
        End Property

        Friend ReadOnly Property C102() As String
            Get
                Return ResourceManager.GetString("C102")
            End Get
        End Property

        Friend ReadOnly Property C103() As String
            Get
                Return ResourceManager.GetString("C103")
            End Get
        End Property

        Friend ReadOnly Property C104() As String
            Get
                Return ResourceManager.GetString("C104")
            End Get
        End Property

        Friend ReadOnly Property C105() As String
            Get
                Return ResourceManager.GetString("C105")
            End Get
        End Property

        Friend ReadOnly Property C106() As String
            Get
                Return ResourceManager.GetString("C106")
            End Get
        End Property

        Friend ReadOnly Property C107() As String
            Get
                Return ResourceManager.GetString("C107")
            End Get
        End Property

        Friend ReadOnly Property C108() As String
            Get
                Return ResourceManager.GetString("C108")
            End Get
        End Property

        Friend ReadOnly Property Authenticationsucceeded() As String
            Get
                Return ResourceManager.GetString("Authenticationsucceeded")
            End Get
        End Property

        Friend ReadOnly Property checkforrepliesDesc() As String
            Get
                Return ResourceManager.GetString("checkforrepliesDesc")
            End Get
        End Property

        Friend ReadOnly Property DbConnStr2() As String
            Get
                Return ResourceManager.GetString("DbConnStr2")
            End Get
        End Property

        Friend ReadOnly Property mPractice() As String
            Get
                Return ResourceManager.GetString("mPractice")
            End Get
        End Property

        Friend ReadOnly Property MTS_Schedulers() As String
            Get
                Return ResourceManager.GetString("MTS_Schedulers")
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterSMTPServer() As String
            Get
                Return ResourceManager.GetString("PleaseEnterSMTPServer")
            End Get
        End Property

        Friend ReadOnly Property SendA() As String
            Get
                Return ResourceManager.GetString("SendA")
            End Get
        End Property

        Friend ReadOnly Property SendTestEmailTo() As String
            Get
                Return ResourceManager.GetString("SendTestEmailTo")
            End Get
        End Property

        Friend ReadOnly Property Testfailed() As String
            Get
                Return ResourceManager.GetString("Testfailed")
            End Get
        End Property

        Friend ReadOnly Property TestingTheEmail() As String
            Get
                Return ResourceManager.GetString("TestingTheEmail")
            End Get
        End Property

        Friend ReadOnly Property Testsucceeded() As String
            Get
                Return ResourceManager.GetString("Testsucceeded")
            End Get
        End Property

        Friend ReadOnly Property UpdatePractitionerOnlineCalendarDesc() As String
            Get
                Return ResourceManager.GetString("UpdatePractitionerOnlineCalendarDesc")
            End Get
        End Property

        Friend ReadOnly Property XMedia_Schedulers() As String
            Get
                Return ResourceManager.GetString("XMedia_Schedulers")
            End Get
        End Property

        Friend ReadOnly Property calendar_clock_16() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property calendar_refresh_16() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property cancel_16() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property copy_16() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property gear_16() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

        Friend ReadOnly Property ok_16() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property
    End Module
End Namespace
