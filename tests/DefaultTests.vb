Public Class StartPageTests

    <Fact>
    Public Sub EachLoadCountsAndShowsTheSchoolAndSemester()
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
            File.WriteAllText(Path.Combine(site.Folder, "language.txt"), "10")
            page = site.GetPage("Default.aspx")
            Assert.Contains("name=""Button1""", page)
            Assert.DoesNotContain("name=""Button2""", page)
            Assert.Equal("3", File.ReadAllText(Path.Combine(site.Folder, "nCounter.txt")))
        End Using
    End Sub

    <Fact>
    Public Sub AFailedCounterUpdateShowsItsErrorInLabel4()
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
