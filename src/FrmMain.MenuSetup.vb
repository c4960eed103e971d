' Sets up the main form's menus, toolbar and title for the current database, user and interface
' language. Majeda puts the form into a no-database state by disabling the gated menu and toolbar
' items and resetting the status panels. UnMajeda re-enables each item from the user's permission
' checks and shows the database type and name. Open_AC runs UnMajeda only when a database name is
' set. View_By_Lang reads the language flag from the local settings database, then fills every
' caption and the shared LMessage array that Majeda and UnMajeda use for the title, so it has to
' run before them for the title to match the language. ToolsSeparatorVisible shows each toolbar
' separator only when a button in its group is visible.
Imports System.Data.OleDb
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports System.IO

Imports SALES.My.Resources
Imports Microsoft.VisualBasic.Logging
Imports Microsoft.SqlServer.Management.Smo
Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Disables every gated item, but leaves MenuF2, ToolF2, MenuExit, MenuZ1, MenuZ3 and xLangMenu
    ''' alone, so the user can still open a database, exit, open the calculator, read the about box
    ''' and switch language. Child items such as MenuA21 are not set one by one; a disabled parent
    ''' like MenuA2 keeps its drop-down from opening.
    ''' </summary>
    Private Sub Majeda()
        MenuF1.Enabled = False
        MenuF3.Enabled = False
        MenuF4.Enabled = False
        MenuF5.Enabled = False
        MenuF6.Enabled = False
        MenuF7.Enabled = False
        MenuF8.Enabled = False
        MenuF9.Enabled = False

        MenuC1.Enabled = False
        MenuC2.Enabled = False
        MenuC4.Enabled = False
        MenuC5.Enabled = False

        MenuA1.Enabled = False
        MenuA2.Enabled = False
        MenuA3.Enabled = False
        MenuA4.Enabled = False
        MenuA5.Enabled = False
        MenuA6.Enabled = False
        MenuA7.Enabled = False

        MenuI11.Enabled = False
        MenuI12.Enabled = False
        MenuI13.Enabled = False
        MenuI14.Enabled = False
        MenuI15.Enabled = False
        MenuI16.Enabled = False
        MenuI2.Enabled = False
        MenuI3.Enabled = False
        MenuI41.Enabled = False
        MenuI42.Enabled = False
        MenuI5.Enabled = False

        MenuQ1.Enabled = False
        MenuQ2.Enabled = False
        MenuQ3.Enabled = False
        MenuQ4.Enabled = False

        MenuB1.Enabled = False
        MenuB2.Enabled = False
        MenuB3.Enabled = False
        MenuB4.Enabled = False
        MenuB5.Enabled = False
        MenuB6.Enabled = False
        MenuB7.Enabled = False

        ' MenuZ4 is disabled here, but UnMajeda turns it back on for every user with no permission
        ' check.
        MenuZ2.Enabled = False
        MenuZ4.Enabled = False
        MenuZ8.Enabled = False
        MenuZ9.Enabled = False

        ' Each toolbar button here has a menu item with the same suffix, and UnMajeda gives both
        ' the same check, so an item added to one list usually belongs in the matching one too.
        ToolA2.Enabled = False
        ToolA3.Enabled = False
        ToolA6.Enabled = False

        ToolI11.Enabled = False
        ToolI12.Enabled = False
        ToolI13.Enabled = False
        ToolI14.Enabled = False
        ToolI15.Enabled = False
        ToolI2.Enabled = False
        ToolI5.Enabled = False


        ToolQ1.Enabled = False
        ToolQ2.Enabled = False

        ToolB1.Enabled = False
        ToolB2.Enabled = False


        ' These placeholder texts stay until UnMajeda writes the database type and name over them.
        SP1.Text = "Ready"
        SP7.Text = ""
        ' Reads LMessage(0) as it stands now, so the title follows the language only if
        ' View_By_Lang has already filled that slot.
        Me.Text = LMessage(0)
    End Sub

    ''' <summary>
    ''' Turns the raw result of each permission call into the item's Enabled state, so an item is
    ''' usable only when its call returns True. MenuF2 is set to True here even though Majeda never
    ''' disables it.
    ''' </summary>
    Private Sub UnMajeda()
        ' One check, Users_CheckL(169), controls every database-level File action: create, back
        ' up, copy to Access or SQLite, import and export. Open, close and repair (F2 to F4) are
        ' always on once a database is open.
        MenuF1.Enabled = Users_CheckL(169)
        MenuF2.Enabled = True
        MenuF3.Enabled = True
        MenuF4.Enabled = True
        MenuF5.Enabled = Users_CheckL(169)
        MenuF6.Enabled = Users_CheckL(169)
        MenuF7.Enabled = Users_CheckL(169)
        MenuF8.Enabled = Users_CheckL(169)
        MenuF9.Enabled = Users_CheckL(169)

        MenuC1.Enabled = Users_CheckL(167)
        ' Index 0 controls the users manager as well as MenuZ2, MenuZ8 and MenuZ9, so granting or
        ' removing it changes all four at once.
        MenuC2.Enabled = Users_CheckL(0)
        MenuC4.Enabled = Users_CheckL(139)
        MenuC5.Enabled = Users_CheckL(147)

        MenuA1.Enabled = Users_CheckL(1)
        ' Users_EmpChk is a separate function from Users_CheckL, so the same number does not mean
        ' the same permission. For example, MenuA6 uses Users_CheckL(11) while MenuA2 uses
        ' Users_EmpChk(11).
        MenuA2.Enabled = Users_EmpChk(11)
        MenuA3.Enabled = Users_EmpChk(1)
        MenuA4.Enabled = Users_CheckL(135)
        MenuA5.Enabled = Users_CheckL(131)
        MenuA6.Enabled = Users_CheckL(11)
        MenuA7.Enabled = Users_EmpChk(21)

        ' MenuI11 and MenuI12 share check 61, and MenuI16 and MenuI5 share 111, so these pairs are
        ' always enabled or disabled together.
        MenuI11.Enabled = Users_CheckL(61)
        MenuI12.Enabled = Users_CheckL(61)
        MenuI13.Enabled = Users_CheckL(71)
        MenuI14.Enabled = Users_CheckL(51)
        MenuI15.Enabled = Users_EmpChk(31)
        MenuI16.Enabled = Users_CheckL(111)
        MenuI2.Enabled = Users_CheckL(101)
        MenuI3.Enabled = Users_CheckL(81)
        MenuI41.Enabled = Users_CheckL(91)
        MenuI42.Enabled = Users_CheckL(121)
        MenuI5.Enabled = Users_CheckL(111)

        MenuQ1.Enabled = Users_CheckL(31)
        MenuQ2.Enabled = Users_CheckL(21)
        MenuQ3.Enabled = Users_CheckL(41)
        MenuQ4.Enabled = Users_CheckL(157)

        MenuB1.Enabled = Users_CheckL(155)
        MenuB2.Enabled = Users_CheckL(159)
        MenuB3.Enabled = Users_CheckL(151)
        MenuB4.Enabled = Users_CheckL(161)
        MenuB5.Enabled = Users_CheckL(163)
        MenuB6.Enabled = Users_CheckL(165)
        MenuB7.Enabled = Users_CheckL(143)

        MenuZ2.Enabled = Users_CheckL(0)
        MenuZ4.Enabled = True
        MenuZ8.Enabled = Users_CheckL(0)
        MenuZ9.Enabled = Users_CheckL(0)


        ' Each button repeats the exact call of its menu twin, such as Users_EmpChk(11) for both
        ' ToolA2 and MenuA2. Changing only one side would let the button and the menu item
        ' disagree.
        ToolA2.Enabled = Users_EmpChk(11)
        ToolA3.Enabled = Users_EmpChk(1)
        ToolA6.Enabled = Users_CheckL(11)

        ToolI11.Enabled = Users_CheckL(61)
        ToolI12.Enabled = Users_CheckL(61)
        ToolI13.Enabled = Users_CheckL(71)
        ToolI14.Enabled = Users_CheckL(51)
        ToolI15.Enabled = Users_EmpChk(31)
        ToolI2.Enabled = Users_CheckL(101)
        ToolI5.Enabled = Users_CheckL(111)

        ToolQ1.Enabled = Users_CheckL(31)
        ToolQ2.Enabled = Users_CheckL(21)

        ToolB1.Enabled = Users_CheckL(155)
        ToolB2.Enabled = Users_CheckL(159)


        ' VB reads this as (DatabaseType = DBType.SqlServer) = True, which gives the same result
        ' as the plain comparison. If DatabaseType matches none of the three branches, SP1 and SP7
        ' keep their earlier text, for example "Ready" and empty after Majeda.
        If DatabaseType = DBType.SqlServer = True Then
            ' The server label is a fixed string. It is not read from the connected server.
            SP1.Text = "SQL Server 2012 - " & DataName
            SP7.Text = NameData
        ElseIf DatabaseType = DBType.Access = True Then
            SP1.Text = "Database Access - " & DataName
            SP7.Text = NameData
        ElseIf DatabaseType = DBType.MySQL = True Then
            SP1.Text = "MySQL Server - " & DataName
            SP7.Text = NameData
        End If
        ' Builds the title as message, user and database. For example, with the English texts,
        ' user "admin" and database "Shop", it shows "The Developed Software Group ( Sales Program
        ' ) < admin > - Shop".
        Me.Text = LMessage(0) + " < " + Users_UserName + " > - " + NameData
    End Sub

    ''' <summary>
    ''' Applies the user's permissions after a database is chosen, and marks the panel as open.
    ''' </summary>
    Private Sub Open_AC()
        ' An error raised inside UnMajeda jumps back here and resumes at the next statement of
        ' Open_AC. Items after the failing line keep the state Majeda left them in, yet Panel_Open
        ' still becomes True.
        On Error Resume Next
        ' An empty name means no database is open, so the menus stay as Majeda set them and
        ' Panel_Open is not changed.
        If DataName = "" Then Exit Sub
        UnMajeda()
        Panel_Open = True
    End Sub

    ''' <summary>
    ''' Loads the interface language and rewrites all menu captions and shared messages to match. It
    ''' can run again at any time to switch language.
    ''' </summary>
    Private Sub View_By_Lang()

        'الحصول على بيانات لغة الواجهة 
        PassGo = Open_DatabaseAccess(Cn, Application.StartupPath + "\DataBase.Mdb")
        ' The language flag comes from the ConnectionToServer table in DataBase.Mdb in the startup
        ' folder, opened on the shared Cn. Only the first row is read. If the table is empty, Read
        ' returns False and reading the Lang column raises an error.
        Cmd.CommandText = "Select * From [ConnectionToServer]"
        Cmd.Connection = Cn
        DR = Cmd.ExecuteReader
        DR.Read()
        ' CByte raises an error for a value outside 0 to 255 or one that is not numeric. 0 selects
        ' Arabic, and any other value, such as 1, selects English.
        xLang = CByte(DR("Lang"))
        ' The reader is closed before the connection. Cn and Cmd are shared fields, and an open
        ' reader would block the next command that uses them.
        DR.Close()
        Cn.Close()

        If xLang = 0 Then
            ' Mirrors the form for Arabic. Child controls left at the default Inherit setting
            ' follow the form.
            Me.RightToLeft = Windows.Forms.RightToLeft.Yes
            ' A single & marks the access-key letter, and && shows a literal ampersand, as in the
            ' BackUp && Restore item.
            FilesMenu.Text = "ال&ملفات"
            MenuF1.Text = "إنشاء ملف قاعدة البيانات"
            MenuF2.Text = "فتح ملف قاعدة البيانات"
            MenuF3.Text = "إغلاق ملف قاعدة البيانات"
            MenuF4.Text = "صيانة ملف قاعدة البيانات"
            MenuF5.Text = "... BackUp && Restore Database"
            MenuF6.Text = "نسخ قاعدة البيانات إلى ملف Access"
            MenuF7.Text = "استيراد قاعدة بيانات خارجية ..."
            MenuF8.Text = "نسخ قاعدة البيانات إلى ملف SQLite"
            MenuF9.Text = "تصدير إلى قاعدة بيانات خارجية"
            MenuExit.Text = "خروج من البرنامج"

            ConstantsMenu.Text = "ال&ثوابت"
            MenuC1.Text = "الثوابت العامة ..."
            MenuC2.Text = "إدارة المستثمرين"
            MenuC4.Text = "قائمة العملات ..."
            MenuC5.Text = "الإختصارات الخاصة"

            AccountsMenu.Text = "البطا&قات"
            MenuA1.Text = "قائمة بطاقات الموردون"
            MenuA2.Text = "قائمة بطاقات الزبائن"
            MenuA21.Text = "زبائن التجزئة"
            MenuA22.Text = "زبائن الجملة"
            MenuA23.Text = "كبار الزبائن"
            MenuA3.Text = "قائمة بطاقات البائعين"
            MenuA31.Text = "فريق التجزئة"
            MenuA32.Text = "فريق الجملة"
            MenuA33.Text = "فريق كبار الزبائن"
            MenuA34.Text = "فريق الترويج"
            MenuA4.Text = "بطاقات المجموعات"
            MenuA5.Text = "بطاقات المستودعات"
            MenuA6.Text = "قائمة بطاقات المواد"
            MenuA7.Text = "قائمة بطاقات المسارات"


            StatementsMenu.Text = "ال&فواتير"
            MenuI11.Text = "فواتير المبيعات"
            MenuI12.Text = "مرتجعات المبيعات"
            MenuI13.Text = "مذكرات إخراج المواد"
            MenuI14.Text = "مذكرات إدخال المواد"
            MenuI15.Text = "مذكرات مرتجعات الإخراج"
            MenuI16.Text = "طلبات وعروض الشراء"
            MenuI2.Text = "نقاط البيع النقدية"
            MenuI3.Text = "تجميع وتفكيك المواد"
            MenuI41.Text = "بطاقات مناقلة المواد"
            MenuI42.Text = "مذكرات التحميل والتفريغ"
            MenuI5.Text = "طلبات البيع والإخراج"

            JournalMenu.Text = "ال&دفعات"
            MenuQ1.Text = "قائمة الإيصالات"
            MenuQ2.Text = "تسديد الفواتير"
            MenuQ3.Text = "جدول الشيكات"
            MenuQ4.Text = "التقرير اليومي"

            TransportMenu.Text = "ال&كشوف والتقارير"
            MenuB1.Text = "كشوف الحساب"
            MenuB2.Text = "جرد المستودعات"
            MenuB3.Text = "تقارير المبيعات"
            MenuB31.Text = "مبيعات البائع"
            MenuB32.Text = "مبيعات المشرف"
            MenuB33.Text = "مبيعات المدير"

            MenuB4.Text = "تقارير الحركات"
            MenuB41.Text = "الحركة اليومية للمواد"
            MenuB42.Text = "الحركة اليومية للمجموعات"
            MenuB43.Text = "الحركة اليومية للمستودعات"
            MenuB44.Text = "حركة مادة محددة"
            MenuB45.Text = "حركة مجموعة محددة"
            MenuB46.Text = "حركة مستودع محدد"
            MenuB47.Text = "حركة إجمالي المواد"
            MenuB48.Text = "حركة إجمالي المجموعات"
            MenuB49.Text = "حركة إجمالي المستودعات"

            MenuB5.Text = "تقارير الأرباح"
            MenuB51.Text = "قائمة المواد وأرباحها"
            MenuB52.Text = "قائمة الزبائن والأرباح"
            MenuB53.Text = "قائمة البائعين والأرباح"
            MenuB54.Text = "قائمة الفواتير وأرباحها"

            MenuB6.Text = "تقارير مختلفة"
            MenuB61.Text = "المواد الجامدة"
            MenuB62.Text = "المواد الأكثر حركة"
            MenuB63.Text = "كشف المواد والزبائن"
            MenuB64.Text = "كشف والزبائن والمواد"
            MenuB65.Text = "كشف المجموعات والزبائن"
            MenuB66.Text = "كشف والزبائن والمجموعات"

            MenuB7.Text = "جدول زيارات البائعين"

            ServicesMenu.Text = "ال&خدمات"
            MenuZ1.Text = "الآلة الحاسبة"
            MenuZ2.Text = "إعادة ترتيب الأرصدة"
            MenuZ3.Text = "حول البرنامج"
            MenuZ4.Text = "دليل الهاتف"
            MenuZ8.Text = "نقل حركة زبون لآخر"
            MenuZ9.Text = "نقل حركة مادة لأخرى"
            ' The language item shows the name of the other language, so it reads as the target of
            ' the switch.
            xLangMenu.Text = "&English"
        Else
            ' Setting No on the English side undoes the mirroring when switching back from Arabic.
            Me.RightToLeft = Windows.Forms.RightToLeft.No
            FilesMenu.Text = "&Files"
            MenuF1.Text = "New Database"
            MenuF2.Text = "Open Database"
            MenuF3.Text = "Close Database"
            MenuF4.Text = "Database Repair"
            MenuF5.Text = "BackUp && Restore Database"
            MenuF6.Text = "Copy Database To Access File"
            MenuF7.Text = "Database Import ..."
            MenuF8.Text = "Copy Database To SQLite File"
            MenuF9.Text = "Database Export ..."
            MenuExit.Text = "Exit"

            ConstantsMenu.Text = "&Constants"
            MenuC1.Text = "Public Constants"
            MenuC2.Text = "Users Manager"
            MenuC4.Text = "Currencies List"
            MenuC5.Text = "Abbreviation Special List"

            AccountsMenu.Text = "Car&ds"
            MenuA1.Text = "Suppliers Table"
            MenuA2.Text = "Customers Table"
            MenuA21.Text = "Retail Customers"
            MenuA22.Text = "Wholesale Customers"
            MenuA23.Text = "Top Customers"
            MenuA3.Text = "Salesmen Table"
            MenuA31.Text = "Retail Team"
            MenuA32.Text = "Wholesale Team"
            MenuA33.Text = "Top Customers"
            MenuA34.Text = "Promotion Team"
            MenuA4.Text = "Groups List"
            MenuA5.Text = "Warehouses List"
            MenuA6.Text = "Products Table"
            MenuA7.Text = "Paths Table"

            StatementsMenu.Text = "&Invoices"
            MenuI11.Text = "Sales Invoices"
            MenuI12.Text = "Returned Sales"
            MenuI13.Text = "Delivery Notes Table"
            MenuI14.Text = "Entry Notes Table"
            MenuI15.Text = "Return Lists Table"
            MenuI16.Text = "Purchase Orders && Quotes"
            MenuI2.Text = "Point of Sale Cash"
            MenuI3.Text = "Collection && Dismantling"
            MenuI41.Text = "Transfers Of Products"
            MenuI42.Text = "Loading && Unloading Table"
            MenuI5.Text = "Sales && Output Orders"

            JournalMenu.Text = "&Payments"
            MenuQ1.Text = "Receipts Table"
            MenuQ2.Text = "Invoices Payments"
            MenuQ3.Text = "Cheques List ..."
            MenuQ4.Text = "Daily Report ..."

            TransportMenu.Text = "&Statements && Reports"
            MenuB1.Text = "Statements"
            MenuB2.Text = "Warehouse Inventory"
            MenuB3.Text = "Sales Reports"
            MenuB31.Text = "Salesman Sales"
            MenuB32.Text = "Supervisor Sales"
            MenuB33.Text = "Director Sales"

            MenuB4.Text = "Reports Of Movements"
            MenuB41.Text = "Daily Products Statement"
            MenuB42.Text = "Daily Groups Statement"
            MenuB43.Text = "Daily Warehouses Statement"
            MenuB44.Text = "Product Statement"
            MenuB45.Text = "Group Statement"
            MenuB46.Text = "Warehouse Statement"
            MenuB47.Text = "Total Products Movement"
            MenuB48.Text = "Total Groups Movement"
            MenuB49.Text = "Total Warehouses Movement"

            MenuB5.Text = "Earnings Reports"
            MenuB51.Text = "Products && Profits"
            MenuB52.Text = "Customers && Profits"
            MenuB53.Text = "Salesmen && Profits"
            MenuB54.Text = "Invoices && Profits"

            MenuB6.Text = "Various Reports"
            MenuB61.Text = "Freeze Products ..."
            MenuB62.Text = "The Most Moving Products"
            MenuB63.Text = "Products && Customers Statement"
            MenuB64.Text = "Customers && Products Statement"
            MenuB65.Text = "Groups && Customers Statement"
            MenuB66.Text = "Customers && Groups Statement"

            MenuB7.Text = "Salesmen Business Visits"

            ServicesMenu.Text = "&Services"
            MenuZ1.Text = "Calculator"
            MenuZ2.Text = "Arrangement ..."
            MenuZ3.Text = "About Program ..."
            MenuZ4.Text = "Telephone Book"
            MenuZ8.Text = "Transfer Customer Movement To Another"
            MenuZ9.Text = "Transfer Product Movement To Another"
            xLangMenu.Text = "&عربي"
        End If

        ' Both branches fill the same indexes, 0 to 37, 48, 49 and 69. A message added to only one
        ' branch keeps whatever text that slot held before, possibly in the other language, after a
        ' switch.
        If xLang = 0 Then
            ' Majeda and UnMajeda copy this slot into the title only when they run, so after a
            ' language switch the title changes only when one of them is called again.
            LMessage(0) = "مجموعة البرامج المطورة - برنامج المبيعات"
            LMessage(1) = "من فضلك ، أدخل دارة الحماية"
            LMessage(2) = "هل أنت متأكد من الإصلاح والضغط ؟"
            LMessage(3) = "هل أنت متأكد من الخروج ؟"
            LMessage(4) = "... تعديل إسم قاعدة البيانات"
            LMessage(5) = "استعراض ..."
            LMessage(6) = "هل أنت متأكد من الحذف ؟"
            LMessage(7) = "كلمة المرور المدخلة خاطئة"
            LMessage(8) = "هل أنت متأكد من الإنشاء ؟"
            LMessage(9) = "تمت عملية إنشاء النسخة الإحتياطية بنجاح"
            LMessage(10) = "تمت عملية استعادة النسخة الإحتياطية بنجاح"
            LMessage(11) = "سيتم إغلاق البرنامج بسبب قطع الإتصال مع قاعدة البيانات ، قم بإعادة فتح البرنامج من جديد"
            LMessage(12) = "تمت عملية نسخ قاعدة البيانات بنجاح"
            LMessage(13) = "فشلت عملية إنشاء النسخة الإحتياطية لقاعدة البيانات"
            LMessage(14) = "فشلت عملية استعادة قاعدة البيانات من النسخة الإحتياطية"
            LMessage(15) = "سيتم إنشاء نسخة احتياطية للبيانات فهل تريد إتمام العملية ؟"
            LMessage(16) = "هل أنت متأكد من الاستيراد ؟"
            LMessage(17) = "هل تريد الحفظ قبل الإغلاق ؟"
            LMessage(18) = "هل تريد الحفظ فبل إنشاء بطاقة جديدة ؟"
            LMessage(19) = "إنتبه ! أنت على وشك ترقيم لا يمكنك الرجوع عنه ، فهل أنت متأكد من الترقيم ؟"
            LMessage(20) = "... أدخل عدد السجلات التي تريد إدراجها"
            LMessage(21) = "... أدخل الجملة المطلوبة"
            LMessage(22) = "هل أنت متأكد من التغيير ؟"
            LMessage(23) = "... أدخل العدد الذي تريد ضربه بالكميات"
            LMessage(24) = "هل أنت متأكد من الإدراج ؟"
            LMessage(25) = "هل أنت متأكد من الحفظ ؟"
            LMessage(26) = "قاعدة البيانات موجودة مسبقاً ، رجاء إنشاء قاعدة بيانات جديدة"
            LMessage(27) = "هل أنت متأكد من التدوير ؟"
            LMessage(28) = "قاعدة البيانات غير متوافقة مع هذا البرنامج"
            LMessage(29) = "تمت عملية تدوير القيود بنجاح"
            LMessage(30) = "... أدخل عدد اللواصق التي تريد طباعتها"
            LMessage(31) = "... أدخل رقم بطاقة الإئتمان"
            LMessage(32) = "تمت عملية الإحضار بنجاح"
            LMessage(33) = "هل أنت متأكد من الإحضار ؟"
            LMessage(34) = "إنتبه ! أنت على وشك تجميع لا يمكنك الرجوع عنه ، فهل أنت متأكد من التجميع ؟"
            LMessage(35) = "هل أنت متأكد من النقل ؟"
            LMessage(36) = "هل أنت متأكد من التصدير ؟"
            LMessage(37) = "هل أنت متأكد من الحفظ والتسديد ؟"
            LMessage(48) = "لا تستطيع الحفظ دون إدخال الزبون"
            LMessage(49) = "رقم البطاقة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد"
            LMessage(69) = "رقم القائمة المدخل موجود مسبقاً ، سيتم تغييره أوتوماتيكياً ، قم بالحفظ من جديد"
        Else
            LMessage(0) = "The Developed Software Group ( Sales Program )"
            LMessage(1) = "Please, enter the security circuit"
            LMessage(2) = "Are you sure for repair ?"
            LMessage(3) = "Are you sure for exit ?"
            LMessage(4) = "Edit database name ..."
            LMessage(5) = "Browse ..."
            LMessage(6) = "Are you sure for delete ?"
            LMessage(7) = "Invalid userName or password ...!"
            LMessage(8) = "Are you sure for create ?"
            LMessage(9) = "Process has successfully created the backup"
            LMessage(10) = "Has the process of restoring the backup successfully"
            LMessage(11) = "The program will be closing due to des contact with the database, Re-Open the program again"
            LMessage(12) = "Has a copy of the database successfully"
            LMessage(13) = "Failed to create the backup of the database"
            LMessage(14) = "Failed to restore the database from backup"
            LMessage(15) = "Will create a backup copy of data, do you want to complete the process ?"
            LMessage(16) = "Are you sure for import ?"
            LMessage(17) = "Do you want to save before closing ?"
            LMessage(18) = "Do you want to save before creating a new card ?"
            LMessage(19) = "Attention ! You will numbering, you can't go back, are you sure of Punctuation ?"
            LMessage(20) = "Enter the number of records that you want to include ..."
            LMessage(21) = "Enter the required sentence"
            LMessage(22) = "Are you sure for change ?"
            LMessage(23) = "Enter the number ..."
            LMessage(24) = "Are you sure for insertion ?"
            LMessage(25) = "Are you sure for save ?"
            LMessage(26) = "The database already exists, please create a new database"
            LMessage(27) = "Are you sure for rotation ?"
            LMessage(28) = "Database is not compatible with this program"
            LMessage(29) = "Has a rotation successfully"
            LMessage(30) = "Enter the number of labels you want to print ..."
            LMessage(31) = "Enter the number of credit card ..."
            LMessage(32) = "Downloaded successfully"
            LMessage(33) = "Are you sure for download ?"
            LMessage(34) = "Attention ! You will Collecting, you can't go back, are you sure of Collecting ?"
            LMessage(35) = "Are you sure for moving ?"
            LMessage(36) = "Are you sure for export ?"
            LMessage(37) = "Are you sure for save & pay ?"
            LMessage(48) = "You cannot save, without the customer entry"
            LMessage(49) = "Card number entry already exists, will be changed automatically, save again !"
            LMessage(69) = "Return List number entry already exists, will be changed automatically, save again !"
        End If

    End Sub

    ''' <summary>
    ''' Shows each separator only when at least one button in its group is visible. It reads
    ''' Visible, not Enabled, so buttons disabled by Majeda still keep their separators. A
    ''' ToolStripItem reports Visible as False while its ToolStrip is hidden, so call this while the
    ''' toolbar is shown, after any change to button visibility.
    ''' </summary>
    Private Sub ToolsSeparatorVisible()
        ToolStripSeparator1.Visible = ToolF2.Visible
        ToolStripSeparator3.Visible = ToolA2.Visible Or ToolA3.Visible
        ToolStripSeparator2.Visible = ToolA6.Visible
        ' One separator covers four invoice buttons. For example, if ToolI11 and ToolI12 are
        ' hidden but ToolI13 is visible, it still shows. ToolI14 has its own separator.
        ToolStripSeparator9.Visible = ToolI11.Visible Or ToolI12.Visible Or ToolI13.Visible Or ToolI15.Visible
        ToolStripSeparator7.Visible = ToolI14.Visible
        ToolStripSeparator4.Visible = ToolI5.Visible
        ToolStripSeparator5.Visible = ToolI2.Visible
        ToolStripSeparator6.Visible = ToolQ1.Visible Or ToolQ2.Visible
        ToolStripSeparator8.Visible = ToolB1.Visible Or ToolB2.Visible
    End Sub

End Class
