' Installs a set of menu-maintenance stored procedures in the screens database, runs menu SQL
' scripts once per user or once per company database, and shows the update history for a contract
' in the gcFiles grid. It also builds the in-memory settings and file-list DataSets and, on first
' run, writes them to XML files under the application-data folder. The ScreensDB field decides
' which database the screens work targets, with SCREENS used whenever it is blank. The settings
' and file lists have a required order: InitializeMainSettings must run before CreateSettings, and
' both Initialize methods must run before MoveRegistry, which saves what they built. Each Try
' block reports failures to ReportError with the company, contract and release text, the method
' signature and the stack trace; all of them except MoveRegistry's also show a message box.
Imports DevExpress.XtraEditors
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraTreeList
Imports SAPbobsCOM
Imports System.Data.SqlClient
Imports System.Text

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

#Region " METHODS "

    ''' <summary>
    ''' Rebuilds the four Prog_menu procedures. One batch drops any old copies, then each CREATE
    ''' PROCEDURE is sent in its own call, because SQL Server requires CREATE PROCEDURE to be the
    ''' first statement in its batch. All four work on syspass_sql rows keyed by user, package,
    ''' level, parent and grandparent. Each such row carries 15 numbered menu slots, and each slot
    ''' has its own literal, switch, program and command columns.
    ''' </summary>
    Private Sub CreateProgMenuSP()

        Dim sSql As String = ""
        Try

            ' The existence test looks in sysobjects by name with type 'P', so on a database
            ' without the procedures the drops are simply skipped. Without this step, the CREATE
            ' statements below would fail because the names would still be taken.
            sSql = "IF EXISTS (SELECT name FROM sysobjects WHERE name = 'Prog_menu_insert' and type = 'P') DROP PROCEDURE Prog_menu_insert "
            ' The four IF…DROP statements are joined into one batch. The trailing space on each
            ' fragment keeps one statement from running into the next.
            sSql = sSql & "IF EXISTS (SELECT name FROM sysobjects WHERE name = 'Prog_menu_exists' and type = 'P') DROP PROCEDURE Prog_menu_exists "
            sSql = sSql & "IF EXISTS (SELECT name FROM sysobjects WHERE name = 'Prog_menu_find' and type = 'P') DROP PROCEDURE Prog_menu_find "
            sSql = sSql & "IF EXISTS (SELECT name FROM sysobjects WHERE name = 'Prog_menu_update' and type = 'P') DROP PROCEDURE Prog_menu_update "


            ' The same target rule is used for every batch: ScreensDB when it is set, otherwise
            ' the database named SCREENS. The string that ExecuteSQLwDB returns is not examined in
            ' this method, so a batch that reports a problem through it does not stop the batches
            ' after it.
            If ScreensDB <> "" Then
                Call SQLControl.ExecuteSQLwDB(sSql, ScreensDB, "Fenbenex Product Updater")
            Else
                Call SQLControl.ExecuteSQLwDB(sSql, "SCREENS", "Fenbenex Product Updater")
            End If

            ' Prog_menu_insert adds a row only when no row already has the same five key values.
            ' The new row uses the user name as the password too, company 0, security switch 'Y',
            ' an empty user group, and @Mnu (up to 25 characters) as the description. @MnuIns
            ' comes back as 'N' when the row was inserted and 'Y' when it already existed. For
            ' example, two calls with the same keys insert one row, and the second call returns
            ' 'Y'.
            sSql = "CREATE PROCEDURE Prog_menu_insert @Usr varchar(16), @Pkg varchar(6),@Level integer,@Parent integer,@GrandParent integer,@Mnu varchar(25),@MnuIns char OUTPUT " &
                  "AS " &
                  "IF NOT EXISTS (select null from dbo.syspass_sql where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent) begin " &
                  "insert into syspass_sql (pass_user,pass_user_password, pass_menu_name , pass_menu_parent ,pass_menu_level , pass_company, pass_grandparent, menu_description, menu_security_sw,pass_user_group) " &
                  "values(@Usr,@Usr, @Pkg, @Parent, @Level,0,@GrandParent,@Mnu,'Y','') " &
                  "Set @MnuIns = 'N' " &
                  "end " &
                  "else " &
                  "begin " &
                  "Set @MnuIns = 'Y' " &
                  "End "
            If ScreensDB <> "" Then
                Call SQLControl.ExecuteSQLwDB(sSql, ScreensDB, "Fenbenex Product Updater")
            Else
                Call SQLControl.ExecuteSQLwDB(sSql, "SCREENS", "Fenbenex Product Updater")
            End If


            ' Prog_menu_exists returns 'Y' when a row with the five keys holds @Mnu in any of
            ' menu_literal_1 to menu_literal_15. It returns 'N' otherwise, including when no row
            ' has those keys at all. For example, if menu_literal_7 is 'REPORTS' and @Mnu is
            ' 'REPORTS', the result is 'Y'.
            sSql = "CREATE PROCEDURE Prog_menu_exists @Usr varchar(16),  @Pkg varchar(6), @Level integer, @Parent integer, @GrandParent integer, @Mnu varchar(25), @MnuIns char OUTPUT " &
            "AS " &
            "IF NOT EXISTS (select null from dbo.syspass_sql where pass_user = @Usr and pass_menu_name = @Pkg  and pass_menu_level= @Level and pass_Menu_parent = @Parent " &
            "and pass_grandparent = @GrandParent and (menu_literal_1 = @Mnu or menu_literal_2 = @Mnu or menu_literal_3 = @Mnu or " &
            "menu_literal_4 = @Mnu or menu_literal_5 = @Mnu or menu_literal_6 = @Mnu or menu_literal_7 = @Mnu or menu_literal_8 = @Mnu or menu_literal_9 = @Mnu or " &
            "menu_literal_10 = @Mnu or menu_literal_11 = @Mnu or menu_literal_12 = @Mnu or menu_literal_13 = @Mnu or menu_literal_14 = @Mnu or menu_literal_15 = @Mnu)) " &
            "Set @MnuIns = 'N' " &
            "Else " &
            "Set @MnuIns = 'Y' "
            If ScreensDB <> "" Then
                Call SQLControl.ExecuteSQLwDB(sSql, ScreensDB, "Fenbenex Product Updater")
            Else
                Call SQLControl.ExecuteSQLwDB(sSql, "SCREENS", "Fenbenex Product Updater")
            End If

            ' Prog_menu_find reads only the first row the cursor yields for the five keys. In
            ' @MnuIns it returns the lowest slot from 1 to 15 whose literal equals @Search or is
            ' NULL or empty, and 0 when all 15 slots hold other text. @Search defaults to '', so
            ' without it the result is simply the first free slot. For example, with literals 'A',
            ' 'B', 'C' in slots 1 to 3 and the rest NULL, searching for 'B' gives 2 and searching
            ' for 'X' gives 4. If no row matches the keys, the fetch leaves @Mnu1 NULL, so the
            ' result is 1.
            sSql = "CREATE PROCEDURE Prog_menu_find @Usr varchar(16),  @Pkg varchar(6), @Level integer, @Parent integer, @GrandParent integer, @Search varchar(16) = '', @MnuIns integer OUTPUT " &
            "AS " &
            "declare @Id as numeric " &
            "declare @Mnu1 as varchar(16) " &
            "declare @Mnu2 as varchar(16) " &
            "declare @Mnu3 as varchar(16) " &
            "declare @Mnu4 as varchar(16) " &
            "declare @Mnu5 as varchar(16) " &
            "declare @Mnu6 as varchar(16) " &
            "declare @Mnu7 as varchar(16) " &
            "declare @Mnu8 as varchar(16) " &
            "declare @Mnu9 as varchar(16) " &
            "declare @Mnu10 as varchar(16) " &
            "declare @Mnu11 as varchar(16) " &
            "declare @Mnu12 as varchar(16) " &
            "declare @Mnu13 as varchar(16) " &
            "declare @Mnu14 as varchar(16) " &
            "declare @Mnu15 as varchar(16) " &
            "declare Menu_Cursor Cursor FORWARD_ONLY READ_ONLY for SELECT a4glidentity,menu_literal_1,menu_literal_2,menu_literal_3,menu_literal_4," &
            "menu_literal_5,menu_literal_6,menu_literal_7,menu_literal_8,menu_literal_9,menu_literal_10,menu_literal_11,menu_literal_12," &
            "menu_literal_13,menu_literal_14,menu_literal_15 from dbo.syspass_sql where pass_user = @Usr and pass_menu_name = @Pkg and " &
            "pass_menu_level= @Level and pass_Menu_parent = @Parent " &
            "and pass_grandparent = @GrandParent " &
            "open Menu_Cursor " &
            "Set @MnuIns = 0 " &
            "fetch next from Menu_Cursor into @Id, @Mnu1,@Mnu2,@Mnu3,@Mnu4,@Mnu5,@Mnu6,@Mnu7,@Mnu8,@Mnu9,@Mnu10,@Mnu11,@Mnu12," &
            "@Mnu13,@Mnu14,@Mnu15 " &
            "close Menu_Cursor " &
            "deallocate Menu_Cursor " &
            "if @Mnu1= @Search or isnull(@Mnu1,'') = '' " &
            "begin " &
            "Set @MnuIns = 1 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu2= @Search or isnull(@Mnu2,'') = '' " &
            "begin " &
            "Set @MnuIns = 2 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu3= @Search or isnull(@Mnu3,'') = '' " &
            "begin " &
            "Set @MnuIns = 3 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu4= @Search or isnull(@Mnu4,'') = '' " &
            "begin " &
            "Set @MnuIns = 4  " &
            " " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu5= @Search or isnull(@Mnu5,'') = '' " &
            "begin " &
            "Set @MnuIns = 5  " &
            " " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu6= @Search or isnull(@Mnu6,'') = '' " &
            "begin " &
            "Set @MnuIns = 6  " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu7= @Search or isnull(@Mnu7,'') = '' " &
            "begin " &
            "Set @MnuIns = 7 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu8= @Search or isnull(@Mnu8,'') = '' " &
            "begin " &
            "Set @MnuIns = 8 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu9= @Search or isnull(@Mnu9,'') = '' " &
            "begin " &
            "Set @MnuIns = 9 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu10= @Search or isnull(@Mnu10,'') = '' " &
            "begin " &
            "Set @MnuIns = 10 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu11= @Search or isnull(@Mnu11,'') = '' " &
            "begin " &
            "Set @MnuIns = 11 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu12= @Search or isnull(@Mnu12,'') = '' " &
            "begin " &
            "Set @MnuIns = 12 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu13= @Search or isnull(@Mnu13,'') = '' " &
            "begin " &
            "Set @MnuIns = 13 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu14= @Search or isnull(@Mnu14,'') = '' " &
            "begin " &
            "Set @MnuIns = 14 " &
            "end " &
            "else " &
            "begin " &
            "if @Mnu15= @Search or isnull(@Mnu15,'') = '' " &
            "begin " &
            "Set @MnuIns = 15 " &
            "end " &
            "else " &
            "begin " &
            "Set @MnuIns = 0 " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End " &
            "End "

            If ScreensDB <> "" Then
                Call SQLControl.ExecuteSQLwDB(sSql, ScreensDB, "Fenbenex Product Updater")
            Else
                Call SQLControl.ExecuteSQLwDB(sSql, "SCREENS", "Fenbenex Product Updater")
            End If


            ' Prog_menu_Update uses @MnuItem from 1 to 15 to choose which numbered set of seven
            ' columns to overwrite: switch, literal, program type, pick number, command line,
            ' package id and program name. It writes them in every row matching the five keys. Any
            ' other @MnuItem value updates nothing. @MnuIns is set to 'Y' in every case, so it
            ' does not show whether a row changed. For example, @MnuItem 4 writes menu_literal_4
            ' and the other six _4 columns, and the slot number Prog_menu_find returns fits this
            ' parameter.
            sSql = "CREATE PROCEDURE Prog_menu_Update @Usr varchar(16), @Pkg varchar(6), @Level integer, @Parent integer, @GrandParent integer, @MnuItem integer, " &
                                                   "@MnuSW varchar(1), @MnuLiteral varchar(25), @MnuPrgType varchar(1), @MnuPickNo smallint, @MnuCommand varchar(8), " &
                                                   "@MnuPkgId varchar(2), @MnuPrgName varchar(8), @MnuIns char OUTPUT AS " &
                                                   "if @MnuItem = 1 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_1 = @MnuSW, " &
                                                   " menu_literal_1 = @MnuLiteral, " &
                                                   "menu_pgm_type_1 = @MnuPrgType, " &
                                                   "menu_pick_no_1 = @MnuPickNo, " &
                                                   "menu_command_line_1 = @MnuCommand, " &
                                                   "menu_pkg_id_1 = @MnuPkgId, " &
                                                   "menu_pgm_name_1 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 2 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_2 = @MnuSW, " &
                                                   " menu_literal_2 = @MnuLiteral, " &
                                                   "menu_pgm_type_2 = @MnuPrgType, " &
                                                   "menu_pick_no_2 = @MnuPickNo, " &
                                                   "menu_command_line_2 = @MnuCommand, " &
                                                   "menu_pkg_id_2 = @MnuPkgId, " &
                                                   "menu_pgm_name_2 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 3 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_3 = @MnuSW, " &
                                                   " menu_literal_3 = @MnuLiteral, " &
                                                   "menu_pgm_type_3 = @MnuPrgType, " &
                                                   "menu_pick_no_3 = @MnuPickNo, " &
                                                   "menu_command_line_3 = @MnuCommand, " &
                                                   "menu_pkg_id_3 = @MnuPkgId, " &
                                                   "menu_pgm_name_3 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 4 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_4 = @MnuSW, " &
                                                   " menu_literal_4 = @MnuLiteral, " &
                                                   "menu_pgm_type_4 = @MnuPrgType, " &
                                                   "menu_pick_no_4 = @MnuPickNo, " &
                                                   "menu_command_line_4 = @MnuCommand, " &
                                                   "menu_pkg_id_4 = @MnuPkgId, " &
                                                   "menu_pgm_name_4 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 5 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_5 = @MnuSW, " &
                                                   " menu_literal_5 = @MnuLiteral, " &
                                                   "menu_pgm_type_5 = @MnuPrgType, " &
                                                   "menu_pick_no_5 = @MnuPickNo, " &
                                                   "menu_command_line_5 = @MnuCommand, " &
                                                   "menu_pkg_id_5 = @MnuPkgId, " &
                                                   "menu_pgm_name_5 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 6 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_6 = @MnuSW, " &
                                                   " menu_literal_6 = @MnuLiteral, " &
                                                   "menu_pgm_type_6 = @MnuPrgType, " &
                                                   "menu_pick_no_6 = @MnuPickNo, " &
                                                   "menu_command_line_6 = @MnuCommand, " &
                                                   "menu_pkg_id_6 = @MnuPkgId, " &
                                                   "menu_pgm_name_6 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 7 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_7 = @MnuSW, " &
                                                   " menu_literal_7 = @MnuLiteral, " &
                                                   "menu_pgm_type_7 = @MnuPrgType, " &
                                                   "menu_pick_no_7 = @MnuPickNo, " &
                                                   "menu_command_line_7 = @MnuCommand, " &
                                                   "menu_pkg_id_7 = @MnuPkgId, " &
                                                   "menu_pgm_name_7 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 8 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_8 = @MnuSW, " &
                                                   " menu_literal_8 = @MnuLiteral, " &
                                                   "menu_pgm_type_8 = @MnuPrgType, " &
                                                   "menu_pick_no_8 = @MnuPickNo, " &
                                                   "menu_command_line_8 = @MnuCommand, " &
                                                   "menu_pkg_id_8 = @MnuPkgId, " &
                                                   "menu_pgm_name_8 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 9 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_9 = @MnuSW, " &
                                                   " menu_literal_9 = @MnuLiteral, " &
                                                   "menu_pgm_type_9 = @MnuPrgType, " &
                                                   "menu_pick_no_9 = @MnuPickNo, " &
                                                   "menu_command_line_9 = @MnuCommand, " &
                                                   "menu_pkg_id_9 = @MnuPkgId, " &
                                                   "menu_pgm_name_9 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 10 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_10 = @MnuSW, " &
                                                   " menu_literal_10 = @MnuLiteral, " &
                                                   "menu_pgm_type_10 = @MnuPrgType, " &
                                                   "menu_pick_no_10 = @MnuPickNo, " &
                                                   "menu_command_line_10 = @MnuCommand, " &
                                                   "menu_pkg_id_10 = @MnuPkgId, " &
                                                   "menu_pgm_name_10 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 11 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_11 = @MnuSW, " &
                                                   " menu_literal_11 = @MnuLiteral, " &
                                                   "menu_pgm_type_11 = @MnuPrgType, " &
                                                   "menu_pick_no_11 = @MnuPickNo, " &
                                                   "menu_command_line_11 = @MnuCommand, " &
                                                   "menu_pkg_id_11 = @MnuPkgId, " &
                                                   "menu_pgm_name_11 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 12 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_12 = @MnuSW, " &
                                                   " menu_literal_12 = @MnuLiteral, " &
                                                   "menu_pgm_type_12 = @MnuPrgType, " &
                                                   "menu_pick_no_12 = @MnuPickNo, " &
                                                   "menu_command_line_12 = @MnuCommand, " &
                                                   "menu_pkg_id_12 = @MnuPkgId, " &
                                                   "menu_pgm_name_12 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 13 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_13 = @MnuSW, " &
                                                   " menu_literal_13 = @MnuLiteral, " &
                                                   "menu_pgm_type_13 = @MnuPrgType, " &
                                                   "menu_pick_no_13 = @MnuPickNo, " &
                                                   "menu_command_line_13 = @MnuCommand, " &
                                                   "menu_pkg_id_13 = @MnuPkgId, " &
                                                   "menu_pgm_name_13 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 14 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_14 = @MnuSW, " &
                                                   " menu_literal_14 = @MnuLiteral, " &
                                                   "menu_pgm_type_14 = @MnuPrgType, " &
                                                   "menu_pick_no_14 = @MnuPickNo, " &
                                                   "menu_command_line_14 = @MnuCommand, " &
                                                   "menu_pkg_id_14 = @MnuPkgId, " &
                                                   "menu_pgm_name_14 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "end " &
                                                   "else " &
                                                   "begin " &
                                                   "if @MnuItem = 15 " &
                                                   "begin " &
                                                   "update dbo.syspass_sql set " &
                                                   " menu_on_off_sw_15 = @MnuSW, " &
                                                   " menu_literal_15 = @MnuLiteral, " &
                                                   "menu_pgm_type_15 = @MnuPrgType, " &
                                                   "menu_pick_no_15 = @MnuPickNo, " &
                                                   "menu_command_line_15 = @MnuCommand, " &
                                                   "menu_pkg_id_15 = @MnuPkgId, " &
                                                   "menu_pgm_name_15 = @MnuPrgName " &
                                                   "where pass_user = @Usr and pass_menu_name = @Pkg and pass_menu_level= @Level and pass_Menu_parent = @Parent and pass_grandparent = @GrandParent " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "End " &
                                                   "Set @MnuIns = 'Y' "
            If ScreensDB <> "" Then
                Call SQLControl.ExecuteSQLwDB(sSql, ScreensDB, "Fenbenex Product Updater")
            Else
                Call SQLControl.ExecuteSQLwDB(sSql, "SCREENS", "Fenbenex Product Updater")
            End If

        Catch ex As Exception
            ' An exception here abandons the batches that have not run yet. Drops or creates that
            ' were already sent stay in place in the database.
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the SQL script in sFileName once. For each user, it replaces every exact,
    ''' case-sensitive "&lt;username&gt;" with that user's name and runs the result against the
    ''' screens database. The function returns True only when every run comes back with a blank
    ''' string. The first non-blank return stops the loop and returns False, but the scripts for
    ''' users before it have already been applied. For example, with aUser {"U1","U2"}, the script
    ''' runs twice, once with U1 and once with U2 in place of the placeholder.
    ''' </summary>
    Public Function UpdateProgressionMenu(ByVal aUser() As String, ByVal sFileName As String) As Boolean
        Dim sProgMenu As String
        Dim sProgMenuReplaced As String
        Dim iCounter As Integer
        Dim sReturn As String = ""

        Try
            ' True is set before anything runs, so both an empty user array and a run where every
            ' user succeeds return True without another assignment.
            UpdateProgressionMenu = True


            Dim fileReader As System.IO.StreamReader
            fileReader = New System.IO.StreamReader(sFileName)
            ' The whole script is held in memory. Replace returns a new string each time, so
            ' sProgMenu keeps the placeholder intact for the next user.
            sProgMenu = fileReader.ReadToEnd()
            fileReader.Close()

            ' UBound of a zero-length array is -1, so an empty array skips the loop entirely.
            For iCounter = 0 To UBound(aUser)
                sProgMenuReplaced = sProgMenu.Replace("<username>", aUser(iCounter))

                If ScreensDB <> "" Then
                    sReturn = SQLControl.ExecuteSQLwDB(sProgMenuReplaced, ScreensDB, "Fenbenex Product Updater")
                Else
                    sReturn = SQLControl.ExecuteSQLwDB(sProgMenuReplaced, "SCREENS", "Fenbenex Product Updater")
                End If

                ' Any non-blank text from ExecuteSQLwDB is treated as a failure. Because of Trim,
                ' a return made only of whitespace still counts as success.
                If sReturn.Trim <> "" Then
                    UpdateProgressionMenu = False
                    Exit Function
                End If

            Next

        Catch ex As Exception
            ' Exceptions, such as a missing script file or an aUser of Nothing, also end with
            ' False, after the report below.
            UpdateProgressionMenu = False
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)
        End Try

    End Function
    ''' <summary>
    ''' Runs the same SQL script against each database named in aCompany, reading the file again for
    ''' every company. Unlike UpdateProgressionMenu, nothing is substituted in the script, and the
    ''' target comes from the array rather than from ScreensDB. The first company whose run returns
    ''' non-blank text stops the loop with False; companies before it are already updated.
    ''' </summary>
    Public Function UpdateEsMenu(ByVal aCompany() As String, ByVal sFileName As String) As Boolean
        Dim sEsMenu As String
        Dim iCounter As Integer = 0

        Try

            For iCounter = 0 To UBound(aCompany)
                ' True is assigned only inside the loop, so an empty aCompany leaves the function
                ' at its Boolean default of False.
                UpdateEsMenu = True


                Dim fileReader As System.IO.StreamReader
                fileReader = New System.IO.StreamReader(sFileName)
                sEsMenu = fileReader.ReadToEnd()
                fileReader.Close()

                ' Each array element is passed as the database name. For example, with
                ' {"C1","C2"}, the script runs in C1 and then in C2, and if C1's run returns text,
                ' C2 is never touched.
                If SQLControl.ExecuteSQLwDB(sEsMenu, aCompany(iCounter), "Fenbenex Product Updater").Trim <> "" Then
                    UpdateEsMenu = False
                    Exit Function
                End If

            Next

        Catch ex As Exception
            UpdateEsMenu = False
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)
        End Try

    End Function

    ''' <summary>
    ''' Rebuilds dsFilesToUpdate as a new FilesToUpdate table and fills it with the wsHistUpdater
    ''' rows for vContract, each marked with status History and a fixed icon. It then binds that
    ''' table to gcFiles in place of whatever the grid showed before.
    ''' </summary>
    Private Sub DisplayHistory(ByVal vContract As String)
        Try

            ' This runs before any connection is opened, with the same schema name that the
            ' connection is switched to below.
            SQLControl.CreateHistDB("FENBENEX")

            ' A DataSet that already holds tables is replaced. Adding a second table named
            ' FilesToUpdate to it would throw DuplicateNameException, and Tables(0) would still
            ' point at the old table.
            If dsFilesToUpdate.Tables.Count > 0 Then
                dsFilesToUpdate.Dispose()
                dsFilesToUpdate = New DataSet
            End If

            dsFilesToUpdate.Tables.Add("FilesToUpdate")

            ' Only icon has an explicit type (Image); the other columns default to String. The
            ' update and vers columns are not filled from history, so they stay DBNull in these
            ' rows.
            With dsFilesToUpdate.Tables(0).Columns
                .Add("icon", GetType(Image))
                .Add("itemcode")
                .Add("size")
                .Add("ver")
                .Add("date")
                .Add("description")
                .Add("status")
                .Add("update")
                .Add("vers")
            End With

            Dim oConn As Odbc.OdbcConnection
            ' The history is read over the HANA connection of File > Connect, in the FENBENEX
            ' schema where CreateHistDB and UpdateHistory keep it.
            oConn = New Odbc.OdbcConnection(SQLControl.sHANAODBCConnectionString)
            oConn.Open()
            ' Unqualified names in the query below, such as wsHistUpdater, resolve against this
            ' schema for the rest of this session.
            Call New Odbc.OdbcCommand("Set Schema ""FENBENEX""", oConn).ExecuteNonQuery()


            Dim oCmd As Odbc.OdbcCommand
            Dim oReader As Odbc.OdbcDataReader
            Dim oRows As DataRow

            Dim sSql As String

            ' The order of the select list fixes the reader ordinals 0 to 5 used in the loop. Text
            ' fields are trimmed of trailing blanks, and status is the constant 'History'.
            sSql = "select rtrim(fname) as 'itemcode', fsize as 'size',rtrim(fversion) as 'ver',rtrim(fdone) as 'date',rtrim(fdesc) as 'description','History' as 'status' from wsHistUpdater "
            sSql = sSql & "where  Contract = ?"
            ' HANA takes the quoted aliases ('itemcode') only as identifiers ("itemcode").
            HANASQLRuntimeCleanup(True, sSql)

            ' ODBC binds "?" markers by position, not by name, so "@Contract" is only a label. If
            ' more markers are added, the Add calls must follow their order in the text.
            oCmd = New Odbc.OdbcCommand(sSql)
            ' A Nothing contract is sent as an empty string, so it matches only rows whose
            ' Contract is empty rather than binding a null.
            oCmd.Parameters.AddWithValue("@Contract", If(vContract, String.Empty))
            oCmd.Connection = oConn
            oReader = oCmd.ExecuteReader()
            While oReader.Read()
                oRows = dsFilesToUpdate.Tables(0).NewRow
                ' Every history row shows image index 4 from ImageList1. If the list holds fewer
                ' than five images, this throws and control goes to the Catch.
                oRows.Item("icon") = ImageList1.Images(4)
                oRows.Item("itemcode") = oReader.GetString(0)
                oRows.Item("size") = oReader.GetString(1)
                oRows.Item("ver") = oReader.GetString(2)
                oRows.Item("date") = oReader.GetString(3)
                oRows.Item("description") = oReader.GetString(4)
                oRows.Item("status") = oReader.GetString(5)
                dsFilesToUpdate.Tables(0).Rows.Add(oRows)
            End While
            oReader.Close()
            oConn.Close()


            ' Binding swaps in the new table. Showing the auto-filter row and clearing column
            ' filters stops a filter left from an earlier view from hiding history rows.
            gcFiles.DataSource = dsFilesToUpdate.Tables(0)
            gvFiles.OptionsView.ShowAutoFilterRow = True
            gvFiles.ClearColumnsFilter()

        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)
        End Try
    End Sub

    ''' <summary>
    ''' Adds the MainSettings table to dsSettings with 30 string columns, which CreateSettings fills
    ''' and MoveRegistry writes to XML. It must run before both of them. A second call on the same
    ''' dsSettings throws DuplicateNameException for the table name, and that lands in the Catch.
    ''' </summary>
    Public Sub InitializeMainSettings()
        Try
            dsSettings.Tables.Add("MainSettings")

            With dsSettings.Tables("MainSettings")
                ' These column names are the keys that CreateSettings uses for its first ten
                ' values, and WriteXml uses them as element names in the settings file, so
                ' renaming a column changes both.
                .Columns.Add("contract")
                .Columns.Add("release")
                .Columns.Add("company")
                .Columns.Add("InstallDir")
                .Columns.Add("LastRun")
                .Columns.Add("Version")
                .Columns.Add("DontAskForVersion")
                .Columns.Add("NOUPDATETABLE")
                .Columns.Add("UpdValidateGac")
                .Columns.Add("DeskTopNoPrompt")
                .Columns.Add("ExactInstallDir")
                .Columns.Add("NoAcceleration")
                .Columns.Add("UpdaterServer")
                .Columns.Add("UpdaterUser")
                .Columns.Add("UpdaterPass")
                .Columns.Add("HANAHostName")
                .Columns.Add("HANAPort")
                .Columns.Add("HANASLDPort")
                .Columns.Add("HANAUser")
                .Columns.Add("HANAPass")
                .Columns.Add("TenantName")
                .Columns.Add("TenantPort")
                .Columns.Add("LoginSSO")
                .Columns.Add("DisableDbLogin")
                .Columns.Add("ProxyAddress")
                .Columns.Add("ProxyPort")
                .Columns.Add("ProxyPassword")
                .Columns.Add("ProxyUser")
                .Columns.Add("ProxyByPassLocal")
                .Columns.Add("ProxyUserPassRequired")
            End With
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)
        End Try

    End Sub

    ''' <summary>
    ''' Replaces dsFiles with a new DataSet that has one empty Files table with the columns File and
    ''' AttachmentDateTime, ready for MoveRegistry to write to Files.xml. dsFiles must not be
    ''' Nothing when this is called, because Tables.Clear runs on the old object first; otherwise a
    ''' NullReferenceException goes to the Catch.
    ''' </summary>
    Public Sub InitializeFileSettings()
        Try

            dsFiles.Tables.Clear()
            dsFiles = Nothing
            ' The old DataSet is emptied before the field is pointed at a new one, so any other
            ' reference still holding the old object sees no tables.
            dsFiles = New DataSet

            dsFiles.Tables.Add("Files")

            With dsFiles.Tables("Files")
                .Columns.Add("File")
                .Columns.Add("AttachmentDateTime")
            End With
        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one row to MainSettings with empty strings in the first ten columns; the other
    ''' twenty columns stay DBNull. Every call adds another row, and MoveRegistry calls it only when
    ''' the settings file is missing. If InitializeMainSettings has not run, Tables("MainSettings")
    ''' is Nothing and NewRow throws into the Catch.
    ''' </summary>
    Public Sub CreateSettings()
        Try

            Dim drSettings As DataRow

            drSettings = dsSettings.Tables("MainSettings").NewRow

            drSettings("contract") = ""
            drSettings("release") = ""
            drSettings("company") = ""
            drSettings("InstallDir") = ""
            drSettings("LastRun") = ""
            drSettings("Version") = ""
            drSettings("DontAskForVersion") = ""
            drSettings("NOUPDATETABLE") = ""
            drSettings("UpdValidateGac") = ""
            drSettings("DeskTopNoPrompt") = ""

            ' NewRow only creates a detached row with the table's schema. The row becomes part of
            ' the table, and of what WriteXml saves, only at this Add.
            dsSettings.Tables("MainSettings").Rows.Add(drSettings)


        Catch ex As Exception
            XtraMessageBox.Show(Me, System.Reflection.MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Dim sErr As String = ""
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & " Method: " & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)
        End Try

    End Sub
    ''' <summary>
    ''' Handles first-run setup of the settings files. If the file at g_sAppDataXML already exists,
    ''' it returns at once and changes nothing, g_sFileDataXML included. Otherwise it adds a default
    ''' settings row and writes dsSettings and the current dsFiles to two XML files in
    ''' g_sAppDataDir. Both Initialize methods must have run first, so that the tables it fills and
    ''' writes exist.
    ''' </summary>
    Public Sub MoveRegistry()
        Try

            If System.IO.File.Exists(g_sAppDataXML) Then
                Return
            Else


                CreateSettings()

                ' The file-list path is set only on this branch, and it is always Files.xml
                ' directly under g_sAppDataDir.
                g_sFileDataXML = g_sAppDataDir & "\Files.xml"

                ' The folder is created first because WriteXml to a path in a missing folder
                ' throws DirectoryNotFoundException. CreateDirectory also creates any missing
                ' parent folders.
                If Not (System.IO.Directory.Exists(g_sAppDataDir)) Then
                    System.IO.Directory.CreateDirectory(g_sAppDataDir)
                End If

                ' The settings file is written before Files.xml. If the second write fails, the
                ' settings file already exists, so the next call returns early and does not retry
                ' Files.xml.
                dsSettings.WriteXml(g_sAppDataXML)
                dsFiles.WriteXml(g_sFileDataXML)
            End If

        Catch ex As Exception

            Dim sErr As String = String.Empty
            ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & Me.GetType().Name & "::" & System.Reflection.MethodBase.GetCurrentMethod.ToString & vbCrLf & " Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, Me.ProductVersion)

        End Try
    End Sub
    Public Sub AddAppRolesToAll(ByVal aComp() As String)

    End Sub

#End Region

End Class
