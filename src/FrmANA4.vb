''' <summary>The group card of FrmANE4 with its captions in Arabic.</summary>
Public Class FrmANA4
    Inherits FrmANE4

    Public Sub New()
        ' The controls have already been built by FrmANE4's constructor, so only the direction and
        ' the texts change here.
        RightToLeft = Windows.Forms.RightToLeft.Yes : RightToLeftLayout = True
        Label5.Text = "رمز المجموعة :" : Label1.Text = "اسم المجموعة :" : UserName.Text = "تظهر في نقطة البيع"
        LColor.Text = "المجموعة" : Cmd_Photo.Text = "إضافة صورة" : Cmd_Del.Text = "حذف الصورة"
        CmdNew.Text = "جديد" : CmdSave.Text = "حفظ" : CmdExit.Text = "إغلاق"
        ' SCard is the title prefix and SNew the new-card word; SMsg keeps three messages: missing
        ' code, missing name, and code or name already used.
        SCard = "بطاقة مجموعة / " : SNew = "جديد" : SMsg = {"أدخل رمز المجموعة !", "أدخل اسم المجموعة !", "رمز أو اسم المجموعة موجود مسبقاً"}
    End Sub
End Class
