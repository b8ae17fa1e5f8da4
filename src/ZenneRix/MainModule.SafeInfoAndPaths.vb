' Seeds the database with five built-in categories, the fields each one holds and one sample
' record per category. It also rebuilds the stored ID path and display-name path of a file or
' folder by walking up the folder hierarchy. CreateSafeInfoData runs its inserts in a fixed order
' on the shared connection fbcon: category rows first, then categorydetail field rows, then
' categoryitemvalue sample rows that refer to both. GetPath climbs from a file or folder through
' folderstructure rows, calling GetHeaderID at each level to find the parent, until it reaches a
' drawer or an ID with another prefix. Both methods report errors only through a message box when
' Show_Error is True, and they pass an optional transaction down so every lookup runs inside the
' caller's transaction.
Imports FirebirdSql.Data.Firebird
Imports System.Configuration.ConfigurationSettings
Imports System.IO
Imports System.Management
Imports System.Security.Cryptography
Imports PassBox.ConvertLib
Imports Utilities.ConvertLib
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid

Partial Friend Module MainModule

#Region "I) Category Module"
#Region "Create Safe Information Data "

    ''' <summary>
    ''' Writes fixed seed data in three stages on fbcon, with no transaction of its own. An
    ''' exception stops the work at the failing insert and leaves every earlier row in place.
    ''' Nothing here checks for existing rows first. The catch block only shows the error, and the
    ''' Sub then returns normally, so a caller cannot tell a partial seed from a complete one.
    ''' </summary>
    Public Sub CreateSafeInfoData()
        Try
            Dim strquery As String
            Dim myCommand As FbCommand


            ' Category IDs 1 to 5 are hard-coded, and the categorydetail and categoryitemvalue
            ' rows below use the same numbers as catid. Renumbering a category therefore means
            ' changing all three groups together.
            strquery = "Insert into category(catid,catname) values(1,'Banks')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into category(catid,catname) values(2,'Credit/Debit Cards')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into category(catid,catname) values(3,'Emails')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into category(catid,catname) values(4,'Software Licenses')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into category(catid,catname) values(5,'Other Online Accounts')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            '//Categorydetail for Bank
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,1,'Bank Name','Text','N','Y',1)"
            ' In categorydetail, itemid runs from 1 to 42 across all categories and never
            ' restarts. srno restarts at 1 in each category and gives the field's position within
            ' its catid. In every category only the first field has isdefault 'Y', and only the
            ' Password fields have hiddenflag 'Y'.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,2,'Account Number','Text','N','N',2)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,3,'SWIFT/Routing No.','Text','N','N',3)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,4,'Website','Text','N','N',4)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,5,'Login/User Name','Text','N','N',5)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            ' Item 6 is the one field of the Bank category flagged hidden; the other twelve carry
            ' 'N'.
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,6,'Password','Text','Y','N',6)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,7,'Support Phone','Text','N','N',7)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,8,'Card Number','Text','N','N',8)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,9,'Name On Card','Text','N','N',9)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,10,'Pin','Text','N','N',10)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,11,'Security Code','Text','N','N',11)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,12,'Expiry Date','Text','N','N',12)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            ' Notes is the last field of each category and the only one with datatype 'Memo';
            ' every other field is 'Text'.
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(1,13,'Notes','Memo','N','N',13)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            '//CategoryDetail for Credit/Debit Cards
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,14,'Company/Bank Name','Text','N','Y',1)"
            ' Card fields continue the itemid sequence at 14 while srno starts again at 1. As a
            ' result, itemid is unique across the whole table, but srno is unique only within
            ' catid 2.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,15,'Card Number','Text','N','N',2)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,16,'Security Code','Text','N','N',3)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,17,'Name On Card','Text','N','N',4)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,18,'Pin Code','Text','N','N',5)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,19,'Expiry Date','Text','N','N',6)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,20,'Website','Text','N','N',7)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,21,'Login/User Name','Text','N','N',8)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            ' Item 22 is the hidden Password field of catid 2, at position 9.
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,22,'Password','Text','Y','N',9)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,23,'Support Phone','Text','N','N',10)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            ' Item 24 closes catid 2 at srno 11, and the Email category starts at itemid 25.
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(2,24,'Notes','Memo','N','N',11)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            '//CategoryDetail for email
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(3,25,'Email Address','Text','N','Y',1)"
            ' Email uses items 25 to 28. The address field is the default one and sits at srno 1.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(3,26,'Website','Text','N','N',2)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(3,27,'Password','Text','Y','N',3)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(3,28,'Notes','Memo','N','N',4)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            '//CategoryDetail Software Licenses
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,29,'Software Name','Text','N','Y',1)"
            ' Software Licenses uses items 29 to 37, with Software Name as the default field at
            ' srno 1.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,30,'User Name','Text','N','N',2)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,31,'Serial/Key Number','Text','N','N',3)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,32,'Support Phone','Text','N','N',4)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,33,'Support/Updates Expiry','Text','N','N',5)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,34,'Website','Text','N','N',6)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,35,'Login/User Name','Text','N','N',7)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,36,'Password','Text','Y','N',8)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(4,37,'Notes','Memo','N','N',9)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            '//CategoryDetail Online Accounts
            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(5,38,'Title','Text','N','Y',1)"
            ' Other Online Accounts uses items 38 to 42, and 42 is the highest itemid seeded. A
            ' field added to any category needs an itemid above 42, or it collides with an
            ' existing one.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(5,39,'Website','Text','N','N',2)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(5,40,'Login/User Name','Text','N','N',3)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(5,41,'Password','Text','Y','N',4)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categorydetail(catid,itemid,itemname,datatype,hiddenflag,isdefault,srno) values(5,42,'Notes','Memo','N','N',5)"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            '------------------------------------ Category 1 Bank Information -----------------------
            'Default Entry for Sample Bank


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,1,'" + PassFile("Sample Bank", True, "") + "')"
            ' Each sample value goes through PassFile(value, True, "") and the result is spliced
            ' between single quotes in the SQL text, so the returned string must not contain a
            ' single quote. Every row of one sample record shares a catitemid, here 'CI0001'. Each
            ' row pairs that catitemid with the catid and itemid of a field defined above, and
            ' item 1 is the field marked isdefault.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            ' Items 2 to 13 follow the same pattern: one row per Bank field, in the srno order of
            ' the definitions.
            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,2,'" + PassFile("8090101234", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,3,'" + PassFile("101000111", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,4,'" + PassFile("www.samplebank.com/login", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,5,'" + PassFile("Myloginame", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            ' Item 6 is the field defined with hiddenflag 'Y'. Its value is stored through
            ' PassFile in the same way as the visible fields.
            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,6,'" + PassFile("mypassword", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,7,'" + PassFile("800-898-1234", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,8,'" + PassFile("5262 3865 8975 8956 5589", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,9,'" + PassFile("John Doe", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,10,'" + PassFile("1234", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,11,'" + PassFile("789", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,12,'" + PassFile("07/08", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            ' Item 13 is the Memo-typed Notes field, which ends the CI0001 record.
            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0001',1,13,'" + PassFile("My notes for this bank", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            '------------------------------------- Category - 2 Credit/Debit Cards -----------------

            'Default Entry for Credit/Debit Cards
            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,14,'" + PassFile("Sample Credit Card", True, "") + "')"
            ' Record CI0002 uses only the card fields 14 to 24. An itemid from another category
            ' here would attach a value to a field that does not belong to catid 2.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,15,'" + PassFile("5262 3865 8975 8956 5589", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,16,'" + PassFile("789", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,17,'" + PassFile("Mr.John Doe", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            ' Item 18 is the card's Pin Code field at srno 5.
            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,18,'" + PassFile("1234", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,19,'" + PassFile("07/08", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,20,'" + PassFile("www.creditcardsample.com/mylogin", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,21,'" + PassFile("myname", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,22,'" + PassFile("mypassword", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,23,'" + PassFile("800-565-1234", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            ' Item 24, Notes, is the last card field and completes CI0002 with eleven rows, one
            ' per field defined for catid 2.
            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0002',2,24,'" + PassFile("My notes for this credit card", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            '-----------------------------Category 3 Email --------------------------------------


            'Default Entry for Emails
            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0003',3,25,'" + PassFile("name@mail.net", True, "") + "')"
            ' Record CI0003 fills all four Email fields, 25 to 28, in order.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0003',3,26,'" + PassFile("webmail.email.net", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0003',3,27,'" + PassFile("mypassword", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0003',3,28,'" + PassFile("My notes for this email", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            '---------------------------- Category 4 Software Licenses -------------------------------

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,29,'" + PassFile("Sample Software", True, "") + "')"
            ' Record CI0004 fills the nine Software License fields, 29 to 37.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,30,'" + PassFile("John Doe", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,31,'" + PassFile("XJ67H89G45RT", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,32,'" + PassFile("888-422-1212", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            ' Item 33 is a 'Text' field, so a date-like value is stored as plain text like any
            ' other.
            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,33,'" + PassFile("01/12/07", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,34,'" + PassFile("www.samplesoftware.info", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,35,'" + PassFile("myaccount", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,36,'" + PassFile("mypassword", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0004',4,37,'" + PassFile("My notes for this software", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            '-------------------------------------- Category 5 OtherOnline Account ------------------------------------

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0005',5,38,'" + PassFile("Sample Trading Account", True, "") + "')"
            ' Record CI0005 fills the five Online Account fields, 38 to 42, which ends the seed
            ' data.
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0005',5,39,'" + PassFile("www.stocks.bonds.com", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()

            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0005',5,40,'" + PassFile("myacname", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0005',5,41,'" + PassFile("mypassword", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            strquery = "Insert into categoryitemvalue (catitemid,catid, itemid,itemvalue) values ('CI0005',5,42,'" + PassFile("My notes for this online account", True, "") + "')"
            myCommand = New FbCommand(strquery, fbcon)
            myCommand.ExecuteNonQuery()


            myCommand.Dispose()
        Catch ex As Exception
            ' The exception is swallowed after the optional message box, so execution continues in
            ' the caller as if the seed had finished.
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub


#End Region '//Category Module


#Region "Get path from root"

    '//for searching the files and the categoryitem from the stored path 
    'i.e. D:\ -> abc (Root folder)
    '                   |
    '           --------------------
    '               |               | 
    '               |-- xyz         |- (List of folders of abc)
    Public Function GetPath(ByVal FileFolderID As String, ByVal FileFolderName As String, ByVal FileFolderFlag As Int16, _
                            Optional ByVal myTran As FirebirdSql.Data.Firebird.FbTransaction = Nothing) As String

        ' Builds two parallel backslash-separated paths, one of IDs and one of names, for a file
        ' (FileFolderFlag 0) or a folder (any other flag). It returns them joined by '>' as
        ' 'idpath>namepath'. The topmost segment reached is removed before returning. On any
        ' exception the result is 'False>False'.
        Dim mycmd As FbCommand
        Try


            Dim myread As FbDataReader
            Dim parentid, strSearchForFilePath, strSearchForCatItemPath As String

            ' Both paths start with the item itself and grow leftwards, since each level found is
            ' prepended with a leading backslash. The name path starts from FileFolderName as
            ' passed in, not from a lookup.
            strSearchForFilePath = "\" & FileFolderID
            strSearchForCatItemPath = "\" & FileFolderName
            mycmd = New FbCommand()
            mycmd.CommandType = CommandType.Text
            mycmd.Connection = fbcon

            ' When a transaction is given, every query here, and every GetHeaderID call below,
            ' runs inside it.
            If Not myTran Is Nothing Then mycmd.Transaction = myTran

            ' A file has no folderstructure row of its own, so its containing folder is found
            ' first through the container table.
            If FileFolderFlag = 0 Then
                mycmd.CommandText = "select fl.folderid,fd.foldername from container fl,folderstructure fd where " & _
                                    "fl.folderid=fd.folderid and fl.fileid=@fileid"
                mycmd.Parameters.Clear()
                ' Only the first 10 characters of FileFolderID are used as the container fileid.
                ' An ID shorter than 10 characters throws ArgumentOutOfRangeException, and the
                ' function returns 'False>False'.
                mycmd.Parameters.Add(New FbParameter("@fileid", FileFolderID.Substring(0, 10)))
                myread = mycmd.ExecuteReader
                ' When the file has no container row, Read returns False and reading folderid
                ' throws, which also ends in 'False>False'.
                myread.Read()
                ' The containing folder becomes the starting point of the upward walk, and its ID
                ' and name are already in both paths.
                parentid = myread("folderid")
                strSearchForFilePath = "\" & myread("folderid") & strSearchForFilePath
                strSearchForCatItemPath = "\" & myread("foldername") & strSearchForCatItemPath
                myread.Close()
            Else
                ' For a folder, the walk starts from the folder itself, whose ID and name already
                ' form the first segment.
                parentid = FileFolderID
            End If

            ' Each pass asks GetHeaderID for the parent of parentid and branches on the first two
            ' characters of the answer. 'DR' adds the drawer and ends the walk. 'FD' adds that
            ' folder and continues from it. Any other prefix stops the walk without adding a
            ' segment.
            Do While True
                If myTran Is Nothing Then
                    ' GetHeaderID returns Nothing when no folderstructure row matches or when its
                    ' own query fails. The Substring call below then throws, and GetPath returns
                    ' 'False>False'. A parent ID shorter than two characters ends the same way.
                    parentid = GetHeaderID(parentid)
                Else
                    parentid = GetHeaderID(parentid, myTran)
                End If

                If parentid.Substring(0, 2) = "DR" Then

                    ' The drawer row supplies the outermost segment of both paths.
                    mycmd.CommandText = "select drawerid,drawername from drawer where drawerid=@drawerid"
                    mycmd.Parameters.Clear()
                    mycmd.Parameters.Add(New FbParameter("@drawerid", parentid))
                    myread = mycmd.ExecuteReader
                    myread.Read()
                    strSearchForFilePath = "\" & myread("drawerid") & strSearchForFilePath
                    strSearchForCatItemPath = "\" & myread("drawername") & strSearchForCatItemPath
                    myread.Close()
                    Exit Do
                ElseIf parentid.Substring(0, 2) = "FD" Then

                    mycmd.CommandText = "select folderid,foldername from folderstructure where folderid=@folderid"
                    mycmd.Parameters.Clear()
                    mycmd.Parameters.Add(New FbParameter("@folderid", parentid))
                    myread = mycmd.ExecuteReader
                    myread.Read()
                    ' parentid is set again from the row just read, which holds the same ID that
                    ' was queried, so the next pass looks up this folder's own header.
                    parentid = myread("folderid")
                    strSearchForFilePath = "\" & myread("folderid") & strSearchForFilePath
                    strSearchForCatItemPath = "\" & myread("foldername") & strSearchForCatItemPath
                    myread.Close()
                Else
                    Exit Do
                End If

            Loop

            ' Example: a file FILEID in folder FD2, inside folder FD1, inside drawer DR1, gives
            ' '\DR1\FD1\FD2\FILEID' before trimming.
            strSearchForFilePath = strSearchForFilePath.Substring(1)
            ' Removing the leading backslash and then everything up to the next one turns the
            ' example into 'FD1\FD2\FILEID', so the drawer is left out. With a single segment such
            ' as '\X', IndexOf gives -1, the +1 makes it 0, and 'X' is kept whole.
            strSearchForFilePath = strSearchForFilePath.Substring(strSearchForFilePath.IndexOf("\") + 1)
            ' The name path is trimmed in the same way, so both halves keep the same number of
            ' segments.
            strSearchForCatItemPath = strSearchForCatItemPath.Substring(1)
            strSearchForCatItemPath = strSearchForCatItemPath.Substring(strSearchForCatItemPath.IndexOf("\") + 1)

            ' Callers split the result on '>'; neither half contains that character unless a
            ' stored name does.
            Return strSearchForFilePath & ">" & strSearchForCatItemPath

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
            ' 'False>False' keeps the two-part shape, so a caller splitting on '>' gets two
            ' 'False' parts instead of a path.
            Return "False" & ">" & "False"
        Finally
            ' Runs on both the success and the error path, after the value to return has been
            ' computed.
            mycmd.Dispose()
        End Try

    End Function

#End Region

#Region "Get compare"

#Region "Get Path of specific file or folder (ie Drawername->foldername->file description)"

    ''' <summary>
    ''' Returns the folderheader column of the folderstructure row whose folderid is hdrid; GetPath
    ''' treats this value as the parent drawer or folder. When no row matches, ExecuteScalar yields
    ''' Nothing. An exception also leaves the result Nothing, because headerID is never assigned;
    ''' the message box appears first if Show_Error is True.
    ''' </summary>
    Public Function GetHeaderID(ByVal hdrid As String, Optional ByVal myTran As FirebirdSql.Data.Firebird.FbTransaction = Nothing) As String
        Dim mycmd As FbCommand
        Dim headerID As String

        Try
            mycmd = New FbCommand()
            mycmd.CommandType = CommandType.Text

            ' Under ADO.NET rules a transaction given to a command must belong to that command's
            ' connection, here fbcon. Assigning the transaction before the connection is fine
            ' because nothing runs until ExecuteScalar.
            If Not myTran Is Nothing Then mycmd.Transaction = myTran

            mycmd.Connection = fbcon
            mycmd.CommandText = "select folderheader from folderstructure where folderid=@folderid"
            mycmd.Parameters.Add(New FbParameter("@folderid", hdrid))
            ' ExecuteScalar returns only the first column of the first row, so at most one
            ' folderheader value is read even when several rows match.
            headerID = mycmd.ExecuteScalar()
            mycmd.Dispose()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
        Return headerID
    End Function

#End Region

#End Region

#End Region

End Module
