' Serves a student login page backed by an Access database and three text files. Every load adds
' one to a hit count kept in nCounter.txt, and reads language.txt to choose which of two buttons
' to show. It also reads a school name and id from SchoolLicense.txt. On first load only, it shows
' school and semester details from the database and turns both buttons off unless the license id
' matches the database's school id. It also adds one to a second count stored in SemesterSetting.
' Both buttons run the same lookup by student id and birthday, and one matching row sends the
' request on to Default2.aspx.
Imports System.Data
Imports System.Data.OleDb
Imports System.IO
Imports System
Imports System.Web
Imports System.Web.Profile
Imports System.Web.Security
Imports System.Web.UI
Imports System.Web.UI.WebControls

Partial Class _Default
    Inherits System.Web.UI.Page
    Implements System.Web.SessionState.IRequiresSessionState
    ''' <summary>
    ''' Shared by every instance of this page in the app domain, so both locked sections take turns
    ''' across concurrent requests; it does not coordinate with other processes.
    ''' </summary>
    Private Shared ReadOnly CounterLock As New Object

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Sessions expire after 10 minutes idle, which bounds how long the UserID and UserPW
        ' values set at login stay in the session.
        Session.Timeout = 10
        Dim dbPassword As String
        dbPassword = "YOUR_DB_PASSWORD"
        Dim myAccess As String = Server.MapPath("~/semesterweb.accdb")
        Dim NumberFile As String = Server.MapPath("~/nCounter.txt")
        ' Holds the file-based hit count, which Label4 later shows after the database count, as in
        ' "[42/57]".
        Dim n As Long = 0
        ' Loads that come at once take turns, so none reads the count while another writes it.
        SyncLock CounterLock
            ' FileMode.Open needs nCounter.txt to exist already; if the file is missing, this
            ' throws and the load fails.
            Dim fs As FileStream = New FileStream(NumberFile, FileMode.Open)
            Dim sr As StreamReader = New StreamReader(fs)
            Dim mytext As String
            mytext = sr.ReadLine
            ' An empty file starts the count at 1. Val reads leading digits and returns 0 for text
            ' without them, so "57" becomes 58 and "abc" becomes 1.
            If mytext = vbNullString Then
                n = 1
            Else
                n = Val(mytext) + 1
            End If
            sr.Close()
            fs.Close()

            ' FileMode.Create truncates the file, so the new number replaces the old one instead
            ' of being appended.
            fs = New FileStream(NumberFile, FileMode.Create)
            Dim sw As StreamWriter = New StreamWriter(fs)
            sw.Write(n.ToString())
            sw.Close()
            fs.Close()
        End SyncLock

        Dim LanguageFile As String = Server.MapPath("~/language.txt")
        Dim fss As FileStream = New FileStream(LanguageFile, FileMode.Open)
        Dim ss As StreamReader = New StreamReader(fss)

        Dim languageLine As String
        languageLine = ss.ReadLine
        ' A missing or empty first line falls back to showing only Button1.
        If languageLine = vbNullString Then
            Button1.Visible = True
            Button2.Visible = False
        Else
            ' The first character controls Button1 and the second controls Button2, where "1"
            ' shows the button; for example "10" or "1" shows only Button1.
            If languageLine.Substring(0, 1) = "1" Then
                Button1.Visible = True
            Else
                Button1.Visible = False
            End If
            ' Mid is 1-based and returns an empty string past the end of the text, so a
            ' one-character line hides Button2 without an error.
            If Mid(languageLine, 2, 1) = "1" Then
                Button2.Visible = True
            Else
                Button2.Visible = False
            End If
        End If

        ss.Close()
        fss.Close()

        Dim sch_id As String = "None"
        Dim sch_name As String = "None"
        Dim statusLicense As Boolean = True

        ' Only the fifth and sixth lines of the license file are used, as school name and school
        ' id; if either is missing or empty, the license is treated as invalid.
        Dim ff As String = Server.MapPath("~/SchoolLicense.txt")
        Dim Lfs As FileStream = New FileStream(ff, FileMode.Open)
        Dim Lsr As StreamReader = New StreamReader(Lfs)
        Dim t1 As String

        t1 = Lsr.ReadLine
        t1 = Lsr.ReadLine
        t1 = Lsr.ReadLine
        t1 = Lsr.ReadLine
        t1 = Lsr.ReadLine

        If t1 = vbNullString Then
            statusLicense = False
        Else
            ' On first load this value is overwritten by the name read from the database.
            sch_name = t1.Trim
        End If
        t1 = Lsr.ReadLine
        If t1 = vbNullString Then
            statusLicense = False
        Else
            sch_id = t1.Trim
        End If
        Lsr.Close()
        Lfs.Close()

        ' Postbacks skip the database; label text and button Enabled state then come back from
        ' view state by default.
        If Not Page.IsPostBack Then
            Dim myConnStr As String
            myConnStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" _
            & myAccess & ";Jet OLEDB:Database Password=" & dbPassword & ";Persist Security Info=False"
            Dim myConn As New OleDbConnection(myConnStr)

            Dim myQuery1 As String = _
            "SELECT top 1 [sch_id], [sch_name] , [sch_AMPHUR], [sch_PROVINCE],[ActivateKey_51], [sch_EngName], [sch_EngPROVINCE] FROM [SchoolInformation]"

            ' Fill opens the closed connection itself and closes it again when finished.
            Dim myAdapter1 As New OleDbDataAdapter(myQuery1, myConn)
            Dim myds1 As New DataSet()
            myAdapter1.Fill(myds1, "information")
            ' Rows(0) assumes SchoolInformation has at least one row; an empty table throws here.
            Label1.Text = "โรงเรียน" & myds1.Tables("information").Rows(0)("sch_name").ToString() & "  อำเภอ" & myds1.Tables("information").Rows(0)("sch_AMPHUR").ToString() & "  จังหวัด" & myds1.Tables("information").Rows(0)("sch_PROVINCE").ToString()
            Label5.Text = myds1.Tables("information").Rows(0)("sch_EngName").ToString() & " School " & myds1.Tables("information").Rows(0)("sch_EngPROVINCE").ToString()
            sch_name = myds1.Tables("information").Rows(0)("sch_name").ToString()
            ' The license stays valid only when both license lines were present and the trimmed
            ' file id equals the database sch_id text exactly.
            If statusLicense Then
                If sch_id <> myds1.Tables("information").Rows(0)("sch_id").ToString() Then
                    statusLicense = False
                End If
            End If
            myds1 = Nothing
            myConn.Close()
            myConn = Nothing


            ' First loads that come at once take turns, so none reads RecStatus9 while another updates it.
            SyncLock CounterLock
                Dim myConn_term As New OleDbConnection(myConnStr)

                Dim myQuery2 As String = _
                "SELECT top 1 [Created], [xEDBE] , [xTerm], [RecStatus9] FROM [SemesterSetting]"
                Dim myAdapter2 As New OleDbDataAdapter(myQuery2, myConn_term)
                Dim myds2 As New DataSet()
                myAdapter2.Fill(myds2, "setting")
                Label2.Text = "ภาคเรียนที่/Semester " & myds2.Tables("setting").Rows(0)("xTerm").ToString & "     ปีการศึกษา/Year " & myds2.Tables("setting").Rows(0)("xEDBE").ToString
                Label3.Text = "ปรับปรุง/Update    " & myds2.Tables("setting").Rows(0)("Created").ToString
                ' The shown database count is the stored value plus one, the same value written
                ' below. For example, RecStatus9 = 41 and n = 57 display "[42/57]".
                Label4.Text = "[" & (myds2.Tables("setting").Rows(0)("RecStatus9") + 1).ToString & "/" & n.ToString & "]"
                ' The update has no WHERE clause, so it sets RecStatus9 on every row of
                ' SemesterSetting. Keeping the read and this write under one lock stops two loads
                ' from both reading 41 and writing 42.
                Dim sloop As String = "update [SemesterSetting] set [RecStatus9] = " & (myds2.Tables("setting").Rows(0)("RecStatus9") + 1).ToString

                If statusLicense Then
                    Button1.Enabled = True
                    Button2.Enabled = True
                Else
                    Button1.Enabled = False
                    Button2.Enabled = False
                End If
                myds2 = Nothing
                myConn_term.Close()
                myConn_term = Nothing
                Dim myConnLoop As New OleDbConnection(myConnStr)
                myConnLoop.Open()
                Dim myCommandLoop As OleDbCommand = New OleDbCommand(sloop, myConnLoop)
                Try
                    myCommandLoop.ExecuteNonQuery()
                Catch ex As Exception
                    ' A failed update puts the error text in Label4 in place of the count instead
                    ' of failing the page.
                    Label4.Text = ex.Message
                End Try
                myConnLoop.Close()
            End SyncLock
        End If
        ' Puts the cursor in the student id box on every load, postbacks included.
        Me.TextBox1.Focus()

    End Sub

    ''' <summary>
    ''' Pads a number below 10 with one leading zero: 7 gives "07" and 12 gives "12".
    ''' </summary>
    Public Function digit2(ByVal n2 As Integer) As String
        If (n2 < 10) Then
            Return "0" & n2.ToString()
        Else
            Return n2.ToString()
        End If

    End Function

    ''' <summary>
    ''' Looks up the student by the id and birthday typed into the two text boxes.
    ''' </summary>
    Protected Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim TextBox1_txt As String = TextBox1.Text
        Dim TextBox2_txt As String = TextBox2.Text
        Dim dbPassword As String
        dbPassword = "YOUR_DB_PASSWORD"
        Dim myAccess As String = Server.MapPath("~/semesterweb.accdb")

        Dim myConnStr As String
        myConnStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" _
        & myAccess & ";Jet OLEDB:Database Password=" & dbPassword & ";Persist Security Info=False"
        Dim myConn As New OleDbConnection(myConnStr)
        Dim myQuery As String = "SELECT [ID], [NAMEX] , [xYearth], [xROOM],[xORDINAL],[BIRTHDAY] FROM [student] where [id] = ? and BIRTHDAY = ?"
        Dim myAdapter As New OleDbDataAdapter(myQuery, myConn)
        ' OleDb binds ? placeholders by position, not by name, so the id must be added before the
        ' birthday.
        myAdapter.SelectCommand.Parameters.AddWithValue("@id", TextBox1_txt)
        myAdapter.SelectCommand.Parameters.AddWithValue("@birthday", TextBox2_txt)
        Dim myds As New DataSet()
        myAdapter.Fill(myds, "student")

        ' Exactly one match is required; zero matches, or duplicates of the same id and birthday,
        ' show the not-found message.
        If myds.Tables("student").Rows.Count = 1 Then
            Session("UserID") = myds.Tables("student").Rows(0)("ID").ToString()
            Session("UserPW") = myds.Tables("student").Rows(0)("BIRTHDAY").ToString()
            Label3.Text = "หมายเลขประจำตัว " & myds.Tables("student").Rows(0)("ID").ToString() & "  ชั้นมัธยมศึกษาปีที่ " & myds.Tables("student").Rows(0)("xYearth").ToString() & "/" & myds.Tables("student").Rows(0)("xROOM").ToString()
            ' Runs Default2.aspx inside this same request with no browser redirect, so the session
            ' values set just above are already in place.
            Server.Transfer("Default2.aspx")
            Session.Remove("UserID")
            Session.Remove("UserPW")
        Else
            ' The typed id is HTML-encoded before being echoed, so it shows as text rather than as
            ' markup.
            Label3.Text = "* ไม่พบข้อมูลนักเรียนหมายเลขประจำตัว [" & HttpUtility.HtmlEncode(TextBox1_txt) & "] *"
            TextBox1.Focus()
        End If


        myds = Nothing
        myConn.Close()
        myConn = Nothing
    End Sub

    ''' <summary>
    ''' Repeats Button1's lookup step for step, so whichever button language.txt makes visible leads
    ''' to the same login.
    ''' </summary>
    Protected Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim TextBox1_txt As String = TextBox1.Text
        Dim TextBox2_txt As String = TextBox2.Text
        Dim dbPassword As String
        dbPassword = "YOUR_DB_PASSWORD"
        Dim myAccess As String = Server.MapPath("~/semesterweb.accdb")

        Dim myConnStr As String
        myConnStr = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" _
        & myAccess & ";Jet OLEDB:Database Password=" & dbPassword & ";Persist Security Info=False"
        Dim myConn As New OleDbConnection(myConnStr)
        Dim myQuery As String = "SELECT [ID], [NAMEX] , [xYearth], [xROOM],[xORDINAL],[BIRTHDAY] FROM [student] where [id] = ? and BIRTHDAY = ?"
        Dim myAdapter As New OleDbDataAdapter(myQuery, myConn)
        myAdapter.SelectCommand.Parameters.AddWithValue("@id", TextBox1_txt)
        myAdapter.SelectCommand.Parameters.AddWithValue("@birthday", TextBox2_txt)
        Dim myds As New DataSet()
        myAdapter.Fill(myds, "student")

        If myds.Tables("student").Rows.Count = 1 Then
            Session("UserID") = myds.Tables("student").Rows(0)("ID").ToString()
            Session("UserPW") = myds.Tables("student").Rows(0)("BIRTHDAY").ToString()
            Label3.Text = "หมายเลขประจำตัว " & myds.Tables("student").Rows(0)("ID").ToString() & "  ชั้นมัธยมศึกษาปีที่ " & myds.Tables("student").Rows(0)("xYearth").ToString() & "/" & myds.Tables("student").Rows(0)("xROOM").ToString()
            Server.Transfer("Default2.aspx")
            Session.Remove("UserID")
            Session.Remove("UserPW")
        Else
            Label3.Text = "* ไม่พบข้อมูลนักเรียนหมายเลขประจำตัว [" & HttpUtility.HtmlEncode(TextBox1_txt) & "] *"
            TextBox1.Focus()
        End If

        myds = Nothing
        myConn.Close()
        myConn = Nothing

    End Sub
End Class
