' Adds a fixed set of WMS program entries to the menu tables of each company database passed in,
' and registers the matching executables in Pwfunc. Each entry follows the same sequence of steps.
' First a count on sysmnu.descr64 checks whether the entry is already there. If it is missing, the
' sibling seq_no values under the target parent are shifted, a Pwfunc row is inserted, and a
' sysmnu row pointing at that fnc_id is inserted. If it exists, many entries only have their
' tree_level reset. Feature flags on DLLRegister decide which groups run, and syscrc.ewfCrc is
' raised per company when something was inserted or deleted.
Imports DevExpress.XtraEditors
Imports System.Reflection

Partial Public Class frmMain
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' aCompany holds the database names that every SQLControl call in the loop targets through its
    ''' second argument. An empty array has an upper bound of -1, so the loop body never runs. A
    ''' Nothing array makes UBound throw, and the Catch block below reports that.
    ''' </summary>
    Public Sub BuildESMenus(ByVal aCompany() As String)
        Try
            Dim i As Integer
            Dim bMenuChanged As Boolean = False
            ' Each company is processed completely before the next one starts, with every check
            ' and statement for it sent to aCompany(i); a single Try around the whole loop means
            ' an exception stops all remaining companies.
            For i = 0 To UBound(aCompany)

                ' Pick Tickets is wanted when either the shipping or the pick-pack feature is on.
                ' Presence is judged only by the descr64 text, so running this again does not
                ' insert a second row.
                If DLLRegister.bShipping Or DLLRegister.bPickPack Then
                    ' GetOneValuewDB returns the count as a single value; CInt turns it into an
                    ' integer, and zero is the only case that takes the insert path.
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS Pick Tickets'", aCompany(i))) = 0 Then
                        bMenuChanged = True
                        ' Before the new row is inserted, every child of the Picking node under
                        ' the top-level 'Billing/Picking/Shipping' menu (m_type 'M') with seq_no 0
                        ' or more is moved down one place. This frees slot 0 for the new entry, so
                        ' siblings at 0,1,2 become 1,2,3.
                        SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 " &
                                      "where prnt_id = (select mnu_id from sysmnu where descr64 = 'Picking' " &
                                      "and prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'Billing/Picking/Shipping' and m_type = 'M')) " &
                                      "and seq_no >= 0 ", aCompany(i), "Fenbenex Product Updater")
                        ' Registers the executable as a function row. The sysmnu insert that
                        ' follows must carry the same fnc_id literal, so the two values have to be
                        ' changed together.
                        SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values " &
                                      "('66960000010', NULL, 0, 'WMS Pick Tickets.exe','-V', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 11506, 1, 'N', 'WMS Pick Tickets', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                        ' INSERT ... SELECT fills root_id and prnt_id from scalar subqueries: the
                        ' first 'Go Menu 1' row of m_type 'G', and the Picking node. If no row
                        ' matches, the column becomes NULL. If more than one matches, SQL Server
                        ' rejects the statement. The new row is a function item (m_type 'F') at
                        ' seq_no 0 with shortcut 'W'.
                        SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                      "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'),newid(), (select mnu_id from sysmnu where descr64 = 'Picking' " &
                                      "and prnt_id = (select mnu_id from sysmnu where descr64 = 'Billing/Picking/Shipping' and m_type = 'M')), 0, 'F', '66960000010', 'WMS Pick Tickets', 'W' ,4  ", aCompany(i), "Fenbenex Product Updater")
                    Else
                        ' When the entry already exists, it is only moved to tree_level 4. This
                        ' path does not set bMenuChanged.
                        SQLControl.ExecuteSQLwDB("update sysmnu set tree_level = 4 where descr64 = 'WMS Pick Tickets'", aCompany(i), "Fenbenex Product Updater")
                    End If
                End If

                ' Shipping is added only for the shipping feature, using the same
                ' shift-then-insert pattern under the 'Shipping' node of the same top-level menu.
                If DLLRegister.bShipping Then
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS Shipping'", aCompany(i))) = 0 Then
                        bMenuChanged = True
                        ' Shifts every Shipping child with seq_no 0 or more, freeing slot 0 for
                        ' WMS Shipping.
                        SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 " &
                                      "where prnt_id = (select mnu_id from sysmnu where descr64 = 'Shipping' " &
                                      "and prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'Billing/Picking/Shipping' and m_type = 'M')) " &
                                      "and seq_no >= 0 ", aCompany(i), "Fenbenex Product Updater")
                        SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values " &
                                      "('66960000014', NULL, 0, 'WMS Shipping.exe','-V', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 11506, 1, 'N', 'WMS Shipping', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                        ' Inserted at seq_no 0 with shortcut 'I' under the Shipping node.
                        SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                      "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'),newid(), (select mnu_id from sysmnu where descr64 = 'Shipping' " &
                                      "and prnt_id = (select mnu_id from sysmnu where descr64 = 'Billing/Picking/Shipping' and m_type = 'M')), 0, 'F', '66960000014', 'WMS Shipping', 'I',4 ", aCompany(i), "Fenbenex Product Updater")
                    Else
                        SQLControl.ExecuteSQLwDB("update sysmnu set tree_level = 4 where descr64 = 'WMS Shipping'", aCompany(i), "Fenbenex Product Updater")
                    End If
                End If

                DLLRegister.bPickPack = True

                ' Besides Pick Pack itself, this block holds the two customer-level entries, Ship
                ' Address and Third Party Account. Those two are only ever inserted and have no
                ' tree_level repair branch.
                If DLLRegister.bPickPack Then
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS Pick Pack'", aCompany(i))) = 0 Then
                        bMenuChanged = True
                        ' Uses max(mnu_id) to pick the Shipping node when more than one row has
                        ' that description.
                        SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 " &
                                      "where prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'Shipping' " &
                                      "and prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'Billing/Picking/Shipping' and m_type = 'M')) " &
                                      "and seq_no >= 0 ", aCompany(i), "Fenbenex Product Updater")
                        SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values " &
                                      "('66960000015', NULL, 0, 'WMS PickPack 2006.exe','-V', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 11506, 1, 'N', 'WMS Pick Pack', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                        ' Pick Pack also takes seq_no 0 under Shipping. If WMS Shipping was
                        ' inserted at 0 earlier in the same run, the shift just above moves it to
                        ' 1, and Pick Pack ends up first.
                        SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                      "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'),newid(), (select mnu_id from sysmnu where descr64 = 'Shipping' " &
                                      "and prnt_id = (select mnu_id from sysmnu where descr64 = 'Billing/Picking/Shipping' and m_type = 'M')), 0, 'F', '66960000015', 'WMS Pick Pack', 'P',4 ", aCompany(i), "Fenbenex Product Updater")
                    Else
                        SQLControl.ExecuteSQLwDB("update sysmnu set tree_level = 4 where descr64 = 'WMS Pick Pack'", aCompany(i), "Fenbenex Product Updater")
                    End If

                    ' Ship Address goes under the 'Customers' menu node (m_type 'M', fnc_id not
                    ' null) that sits beneath the top-level 'A/R' menu.
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS Ship Address'", aCompany(i))) = 0 Then
                        bMenuChanged = True
                        ' This shift has no seq_no filter, so every child of the Customers node
                        ' moves down by one, whatever its position.
                        SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 where prnt_id = " &
                                      "(select top 1 mnu_id from sysmnu where descr64 = 'Customers' and m_type = 'M' and fnc_id is not null and prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'A/R' and m_type = 'M')) ", aCompany(i), "Fenbenex Product Updater")
                        ' Reuses the WMS Setup executable; only the param value differs from the
                        ' other entries that point at it.
                        SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values " &
                                      "('66960000023', NULL, 0, 'WMS Setup.exe','-VAAD', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 12021, 1, 'N', 'WMS Ship Address', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                        ' The row gets the fixed seq_no 3 and shortcut 'D'. Its parent is the
                        ' first Customers node found with m_type 'M' and a non-null fnc_id.
                        SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                      "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'), newid()," &
                                      "(select top 1 mnu_id from sysmnu where descr64 = 'Customers' and m_type = 'M' and fnc_id is not null), 3, 'F', '66960000023', 'WMS Ship Address', 'D',4", aCompany(i), "Fenbenex Product Updater")
                    End If

                    ' Third Party Account follows the same pattern under the same Customers node,
                    ' checked separately so each one is added on its own when missing.
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS Third Party Account'", aCompany(i))) = 0 Then
                        bMenuChanged = True
                        ' Moves every child of the Customers node down by one, including a Ship
                        ' Address row added earlier in this run.
                        SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 where prnt_id = " &
                                      "(select top 1 mnu_id from sysmnu where descr64 = 'Customers' and m_type = 'M' and fnc_id is not null and prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'A/R' and m_type = 'M')) ", aCompany(i), "Fenbenex Product Updater")
                        SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values " &
                                      "('66960000024', NULL, 0, 'WMS Setup.exe','-VTPA', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 12021, 1, 'N', 'WMS Third Party Account', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                        ' Inserted at the fixed seq_no 4 with shortcut 'D' beside Ship Address.
                        SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                      "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'), newid()," &
                                      "(select top 1 mnu_id from sysmnu where descr64 = 'Customers' and m_type = 'M' and fnc_id is not null), 4, 'F', '66960000024', 'WMS Third Party Account', 'D',4", aCompany(i), "Fenbenex Product Updater")
                    End If

                End If

                ' Tag Deployment is gated by the bDist flag and sits under 'Inventory Counts'
                ' beneath the top-level 'BOM & IM' menu.
                If DLLRegister.bDist Then
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS Tag Deployment'", aCompany(i))) = 0 Then
                        bMenuChanged = True
                        ' Only siblings with seq_no above 2 are shifted, which opens slot 3 while
                        ' leaving the first three in place: 0,1,2,3,4 becomes 0,1,2,4,5.
                        SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 where prnt_id = " &
                                      "(select max(mnu_id) from sysmnu where descr64 = 'Inventory Counts' " &
                                      "and prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'BOM & IM' and m_type = 'M')) and seq_no > 2 ", aCompany(i), "Fenbenex Product Updater")
                        SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values" &
                                      "('66960000011', NULL, 0, 'WMS Deploy Tags.exe','-V', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 11506, 1, 'N', 'WMS Tag Deployment', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                        ' Takes the freed slot 3 with shortcut 'T' under the Inventory Counts
                        ' node.
                        SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                      "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'), newid(), (select mnu_id from sysmnu where descr64 = 'Inventory Counts' " &
                                      "and prnt_id = (select mnu_id from sysmnu where descr64 = 'BOM & IM' and m_type = 'M')), 3, 'F', '66960000011', 'WMS Tag Deployment', 'T',4  ", aCompany(i), "Fenbenex Product Updater")
                    Else
                        ' When the entry already exists, only its tree_level is reset to 4, the
                        ' same repair the other flagged groups use.
                        SQLControl.ExecuteSQLwDB("update sysmnu set tree_level = 4 where descr64 = 'WMS Tag Deployment'", aCompany(i), "Fenbenex Product Updater")
                    End If
                End If

                ' WMS Setup is checked for every company with no feature flag, so it is present
                ' whatever features are enabled. It goes under the 'System Settings' node.
                If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS Setup'", aCompany(i))) = 0 Then
                    bMenuChanged = True
                    ' Shifting siblings with seq_no above 3 frees slot 4: 0,1,2,3,4,5 becomes
                    ' 0,1,2,3,5,6.
                    SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 where prnt_id = " &
                                  "(select max(mnu_id) from sysmnu where descr64 = 'System Settings')" &
                                  " and seq_no > 3", aCompany(i), "Fenbenex Product Updater")
                    SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values " &
                                  "('66960000012', NULL, 0, 'WMS Setup.exe','-V', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 3, 1, 'N', 'WMS Setup', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                    ' Takes seq_no 4 with shortcut 'S'; the parent is the row whose descr64 is
                    ' 'System Settings'.
                    SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                  "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'), newid()," &
                                  "(select mnu_id from sysmnu where descr64 = 'System Settings'), 4, 'F', '66960000012', 'WMS Setup', 'S',4", aCompany(i), "Fenbenex Product Updater")
                Else
                    ' Existing WMS Setup rows only have tree_level reset to 4.
                    SQLControl.ExecuteSQLwDB("update sysmnu set tree_level = 4 where descr64 = 'WMS Setup'", aCompany(i), "Fenbenex Product Updater")
                End If

                ' WMS User Setup is also added regardless of features, but only when missing;
                ' there is no tree_level repair branch for it.
                If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS User Setup'", aCompany(i))) = 0 Then
                    bMenuChanged = True
                    ' Shifts System Settings children above seq_no 3 by one before the insert
                    ' below.
                    SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 where prnt_id = " &
                                  "(select max(mnu_id) from sysmnu where descr64 = 'System Settings')" &
                                  " and seq_no > 3", aCompany(i), "Fenbenex Product Updater")
                    SQLControl.ExecuteSQLwDB("    INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values " &
                                  "('66960000033', NULL, 0, 'WMS User Setup.exe','', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 3, 1, 'N', 'WMS User Setup', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                    ' Placed at the fixed seq_no 10 under System Settings with shortcut 'D'.
                    SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                  "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'), newid()," &
                                  "(select mnu_id from sysmnu where descr64 = 'System Settings'), 10, 'F', '66960000033', 'WMS User Setup', 'D',4", aCompany(i), "Fenbenex Product Updater")
                End If

                ' WMS Documents follows the User Setup pattern: no feature flag, insert-only,
                ' under System Settings.
                If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS Documents'", aCompany(i))) = 0 Then
                    bMenuChanged = True
                    SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 where prnt_id = " &
                                  "(select max(mnu_id) from sysmnu where descr64 = 'System Settings')" &
                                  " and seq_no > 3", aCompany(i), "Fenbenex Product Updater")
                    ' Points at the WMS Setup executable with its own param value, like the
                    ' customer-level entries above.
                    SQLControl.ExecuteSQLwDB("    INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values " &
                                  "('66960000022', NULL, 0, 'WMS Setup.exe','-VDOC', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 12021, 1, 'N', 'WMS Documents', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                    ' Also placed at seq_no 10 with shortcut 'D' under System Settings.
                    SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                  "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'), newid()," &
                                  "(select mnu_id from sysmnu where descr64 = 'System Settings'), 10, 'F', '66960000022', 'WMS Documents', 'D',4", aCompany(i), "Fenbenex Product Updater")
                End If


                ' The POP entries go under the 'Entries' node of the top-level POP menu (m_type
                ' 'M', tree_level 1). Each of the three POP blocks tests bPOP on its own.
                If DLLRegister.bPOP Then
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS POP Pick Tickets'", aCompany(i))) = 0 Then
                        bMenuChanged = True
                        ' Shifts Entries children above seq_no 2, opening slot 3 for Pick Tickets.
                        SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 where prnt_id = " &
                                      "(select max(mnu_id) from sysmnu where descr64 = 'Entries' " &
                                      "and prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'POP' and m_type = 'M' and tree_level = 1)) and seq_no > 2 ", aCompany(i), "Fenbenex Product Updater")
                        SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values" &
                                      "('66960000013', NULL, 0, 'WMS POP Pick Tickets.exe','-V', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 11506, 1, 'N', 'WMS POP Pick Tickets', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                        ' Takes seq_no 3 with shortcut 'W' under the POP Entries node.
                        SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                      "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'), newid(), (select mnu_id from sysmnu where descr64 = 'Entries' " &
                                      "and prnt_id = (select mnu_id from sysmnu where descr64 = 'POP' and m_type = 'M' and tree_level = 1)), 3, 'F', '66960000013', 'WMS POP Pick Tickets', 'W',4  ", aCompany(i), "Fenbenex Product Updater")
                    Else
                        ' Existing POP Pick Tickets rows only get tree_level reset to 4.
                        SQLControl.ExecuteSQLwDB("update sysmnu set tree_level = 4 where descr64 = 'WMS POP Pick Tickets'", aCompany(i), "Fenbenex Product Updater")
                    End If
                End If

                If DLLRegister.bPOP Then
                    ' The obsolete Backfill entry is removed from the POP menu when present.
                    ' Because this changes the menu, it sets bMenuChanged.
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS POP Backfill'", aCompany(i))) > 0 Then
                        bMenuChanged = True

                        Dim res As Integer = CInt(SQLControl.GetOneValuewDB("Delete sysmnu where descr64 = 'WMS POP Backfill'", aCompany(i)))
                    End If
                End If

                ' WMS POP is added after the Backfill cleanup, under the same Entries node.
                If DLLRegister.bPOP Then
                    If CInt(SQLControl.GetOneValuewDB("select count(mnu_id) from sysmnu where descr64 = 'WMS POP'", aCompany(i))) = 0 Then
                        bMenuChanged = True
                        ' If POP Pick Tickets was just inserted at 3, this shift moves it to 4,
                        ' and WMS POP takes slot 3.
                        SQLControl.ExecuteSQLwDB("update sysmnu set seq_no = seq_no + 1 where prnt_id = " &
                                      "(select max(mnu_id) from sysmnu where descr64 = 'Entries' " &
                                      "and prnt_id = (select max(mnu_id) from sysmnu where descr64 = 'POP' and m_type = 'M' and tree_level = 1)) and seq_no > 2 ", aCompany(i), "Fenbenex Product Updater")
                        SQLControl.ExecuteSQLwDB("INSERT INTO Pwfunc (fnc_id,descr30,term_id,exename,param,app_type,option_exp,settings,mpackage_0,mpackage_1,mpackage_2,mpackage_3,mpackage_4,mpackage_5,mpackage_6,mpackage_7,slic,sparam,origin,icon,pwreg,rtype,descr64,helpcontext,syscreated,syscreator,sysmodified,sysmodifier,sysguid) Values" &
                                      "('66960000018', NULL, 0, 'WiPopReporting.exe','-V', 'X', NULL, NULL, 0, 0, 0, 0, 0, 0, 0, 0, NULL, NULL, NULL, 11506, 1, 'N', 'WMS POP', NULL, getdate(), 1, getdate() , 1, newid() )", aCompany(i), "Fenbenex Product Updater")
                        ' Inserted at seq_no 3 with shortcut 'O'; its Pwfunc row points at a
                        ' different executable from the other POP entry.
                        SQLControl.ExecuteSQLwDB("INSERT INTO sysmnu (root_id, sysguid, prnt_id, seq_no, m_type, fnc_id, descr64, keyshortcut,tree_level) " &
                                      "select (SELECT TOP 1 mnu_id FROM sysmnu WHERE fnc_id = 'Go Menu 1' AND m_type =  'G'), newid(), (select mnu_id from sysmnu where descr64 = 'Entries' " &
                                      "and prnt_id = (select mnu_id from sysmnu where descr64 = 'POP' and m_type = 'M' and tree_level = 1)), 3, 'F', '66960000018', 'WMS POP', 'O',4 ", aCompany(i), "Fenbenex Product Updater")
                    Else
                        ' Existing WMS POP rows only have tree_level reset to 4.
                        SQLControl.ExecuteSQLwDB("update sysmnu set tree_level = 4 where descr64 = 'WMS POP'", aCompany(i), "Fenbenex Product Updater")
                    End If
                End If

                ' ewfCrc is the menu cache counter; raising it marks the menu tables as changed.
                ' It is only bumped once bMenuChanged is set, which requires an insert or a
                ' delete. tree_level repairs alone never set it.
                If bMenuChanged Then
                    ' The UPDATE has no WHERE clause, so every syscrc row is raised. It runs once
                    ' per company, after all of that company's entries have been handled.
                    SQLControl.ExecuteSQLwDB("UPDATE syscrc SET ewfCrc = ewfCrc + 1", aCompany(i), "Fenbenex Product Updater")
                End If
            Next

        Catch ex As Exception
            ' The message box uses the form's Text as its caption and prefixes the error with the
            ' method name. Company databases already processed keep their changes.
            XtraMessageBox.Show(Me, MethodBase.GetCurrentMethod.Name & " - " & ex.Message, Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Dim sErr As String = ""
            ' The report combines the company, contract and release text boxes with the class
            ' name, the full method signature, the exception message, the stack trace and the
            ' application's ProductVersion.
            DLLRegister.ReportError(txtCompany.Text, txtContract.Text, txtRelease.Text, "Class: " & MyBase.GetType.Name & " Method: " & MethodBase.GetCurrentMethod.ToString & vbCrLf & "Error: " & ex.Message & vbCrLf & "Stack Trace: " & ex.StackTrace.ToString, sErr, ProductVersion)
        End Try
    End Sub

End Class
