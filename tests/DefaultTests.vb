''' <summary>
''' Drives Default.aspx and its login through Site, which serves a temporary copy of the site seeded
''' with extra SQL. Each StartPageTests test builds its own Site, while LoginTests share one
''' Students site as an xUnit class fixture. The start-page checks run in sequence inside one test,
''' since every load raises both counters shown as [database/file].
''' </summary>
Public Class StartPageTests

    <Fact>
    Public Sub EachLoadCountsAndShowsTheSchoolAndSemester()
        ' RecStatus9 starts at 41 and nCounter.txt starts empty, so the first load shows [42/1].
        Using site As New Site("DELETE FROM SchoolInformation; INSERT INTO SchoolInformation VALUES ('1', 'ทดสอบ', 'ก', 'ข', '', 'Test', 'Nan'); UPDATE SemesterSetting SET Created = '2026-05-16', xEDBE = '2568', xTerm = '1', RecStatus9 = 41;")
            Dim page As String = site.GetPage("Default.aspx")
            Assert.Contains(">โรงเรียนทดสอบ  อำเภอก  จังหวัดข<", page)
            Assert.Contains(">Test School Nan<", page)
            Assert.Contains(">ภาคเรียนที่/Semester 1     ปีการศึกษา/Year 2568<", page)
            Assert.Contains(">ปรับปรุง/Update    " & New DateTime(2026, 5, 16).ToString() & "<", page)
            Assert.Contains(">[42/1]<", page)
            ' The licence names school ID 999, not this school's 1, so the buttons stay disabled.
            Assert.Matches("name=""Button1""[^>]*disabled=", page)
            Assert.Matches("name=""Button2""[^>]*disabled=", page)

            Assert.Contains(">[43/2]<", site.GetPage("Default.aspx"))
            ' Changing language.txt from the fixture's 11 to 10 removes Button2 but keeps Button1;
            ' this third load makes the file counter 3.
            File.WriteAllText(Path.Combine(site.Folder, "language.txt"), "10")
            page = site.GetPage("Default.aspx")
            Assert.Contains("name=""Button1""", page)
            Assert.DoesNotContain("name=""Button2""", page)
            Assert.Equal("3", File.ReadAllText(Path.Combine(site.Folder, "nCounter.txt")))
            ' Loads that come at once each count once.
            Threading.Tasks.Parallel.For(0, 20, Sub(i) site.GetPage("Default.aspx"))
            Assert.Equal("23", File.ReadAllText(Path.Combine(site.Folder, "nCounter.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedCounterUpdateShowsItsErrorInLabel4()
        ' The trigger aborts every update of SemesterSetting, so the counter update fails.
        Using site As New Site("CREATE TRIGGER locked BEFORE UPDATE ON SemesterSetting BEGIN SELECT RAISE(ABORT, 'counter locked'); END;")
            Assert.Matches("id=""Label4"">[^<\[]*counter locked", site.GetPage("Default.aspx"))
        End Using
    End Sub

    <Fact>
    Public Sub Digit2PadsToTwoDigits()
        Assert.Equal("07", New _Default().digit2(7))
        Assert.Equal("12", New _Default().digit2(12))
    End Sub
End Class

Public Class Students
    Inherits Site

    Public Sub New()
        ' The rows include an ID with an ampersand and two rows sharing ID 9 and birthday
        ' 1/1/2555.
        MyBase.New("INSERT INTO student VALUES ('4321', 'Somchai', '4', '2', '7', '01/02/2552'), ('12&34', 'Mana', '4', '2', '8', '01/02/2552'), ('5678', 'Suda', '5', '1', '3', '15/11/2551'), ('9', 'A', '1', '1', '1', '1/1/2555'), ('9', 'B', '1', '1', '2', '1/1/2555');")
    End Sub
End Class

Public Class LoginTests
    Implements IClassFixture(Of Students)

    ''' <summary>
    ''' One Students site serves every test in this class, so all logins share its database.
    ''' </summary>
    Private ReadOnly site As Students

    Public Sub New(ByVal site As Students)
        Me.site = site
    End Sub

    <Theory>
    <InlineData("Button1")>
    <InlineData("Button2")>
    Public Sub EachStudentLandsOnDefault2(ByVal button As String)
        Assert.Contains("<span id=""Label1"">4321</span>", site.LogIn(button, "4321", "01/02/2552"))
        Assert.Contains("<span id=""Label1"">5678</span>", site.LogIn(button, "5678", "15/11/2551"))
    End Sub

    <Theory>
    <InlineData("Button1")>
    <InlineData("Button2")>
    Public Sub AnythingButOneMatchShowsNotFound(ByVal button As String)
        ' The right ID with day and month swapped is rejected, and the ID comes back HTML-encoded.
        Assert.Contains(">* ไม่พบข้อมูลนักเรียนหมายเลขประจำตัว [12&amp;34] *<", site.LogIn(button, "12&34", "02/01/2552"))
        Assert.Contains(">* ไม่พบข้อมูลนักเรียนหมายเลขประจำตัว [] *<", site.LogIn(button, "", "01/02/2552"))
        ' Two rows with the same ID and birthday are not one student.
        Assert.Contains(">* ไม่พบข้อมูลนักเรียนหมายเลขประจำตัว [9] *<", site.LogIn(button, "9", "1/1/2555"))
    End Sub
End Class
