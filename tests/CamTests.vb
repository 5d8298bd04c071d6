''' <summary>
''' RPcamdesignBELBEVIO's jobs, each through the form as the program shows it. Page 1 plots PHI
''' on a 120 to 160 degree axis 10 units tall at Y0PLOT 5, so with P_SCF 38 and P_H 684 a
''' constant PHI of 135 lies on row 351 and one of 145 on row 256; column 150 is no grid line.
''' </summary>
Public Class CamTests

    Private Const Part As String = "002_RPcamdesignBELBEVIO"

    ''' <summary>Writes PCAMDESIGNORF.DAT with a constant follower angle and pressure angle.</summary>
    Private Shared Sub WriteCam(top As String, phi As Double, alp As Double)
        Dim records As New List(Of Double())
        records.Add({0.06, -0.118, 0.012, 0.09})
        For thd = 0 To 360
            records.Add({thd, phi, 0.05, 0})
        Next
        For thd = 0 To 360
            records.Add({thd, 0.04, thd - 180, 0.04 * Math.Cos(thd * Math.PI / 180), 0.04 * Math.Sin(thd * Math.PI / 180), alp})
        Next
        WriteRecords(Path.Combine(top, "PCAMDESIGNORF.DAT"), """TEST"",""TEST""", records)
    End Sub

    Private Shared Function PageRows(f As RPcamdesignBELBEVIO.RPcamdesignBELBEVIO) As List(Of Integer)
        Return RowsOf(f.PictureBox1.Image, 150, Color.Blue, 114, 494)
    End Function

    ''' <summary>Shows the form as the program starts it and clicks Run.</summary>
    Private Shared Function Started() As RPcamdesignBELBEVIO.RPcamdesignBELBEVIO
        Dim f As New RPcamdesignBELBEVIO.RPcamdesignBELBEVIO()
        f.Show()
        f.Run.PerformClick()
        Return f
    End Function

    <Fact>
    Public Sub StartsWithItsFiveButtons()
        OnUi(Sub()
                 Using f As New RPcamdesignBELBEVIO.RPcamdesignBELBEVIO()
                     CheckStart(f, "RPcamdesignBELBEVIO")
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub RunPlotsTheFollowerAngleOfTheFile()
        OnUi(Sub()
                 WriteCam(NewDataDir(), 135, 35)
                 Using f = Started()
                     Assert.Equal(1, Module1.P_page)
                     Assert.True(Module1.graphIsCreated)
                     Assert.Equal({350, 351}, PageRows(f))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub NextPGoesThroughPagesTwoToEightAndStaysOnEight()
        OnUi(Sub()
                 WriteCam(NewDataDir(), 135, 35)
                 Using f = Started()
                     For Each expected In {2, 3, 4, 5, 6, 7, 8, 8}
                         Dim before = f.PictureBox1.Image
                         f.NextP.PerformClick()
                         Assert.Equal(expected, Module1.P_page)
                         Assert.True(Module1.graphIsCreated)
                         Assert.NotSame(before, f.PictureBox1.Image)
                     Next
                     ' Page 8 plots the pressure angle on a 0 to 90 degree axis: 35 lies on row 346.
                     Assert.Equal({345, 346}, PageRows(f))
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub PrevPGoesBackAndOnPageOneReadsTheFileAgain()
        OnUi(Sub()
                 Dim top = NewDataDir()
                 WriteCam(top, 135, 35)
                 Using f = Started()
                     f.NextP.PerformClick()
                     f.PrevP.PerformClick()
                     Assert.Equal(1, Module1.P_page)
                     Assert.Equal({350, 351}, PageRows(f))
                     WriteCam(top, 145, 35)
                     f.PrevP.PerformClick()
                     Assert.Equal(1, Module1.P_page)
                     Assert.Equal({255, 256}, PageRows(f))
                 End Using
             End Sub)
    End Sub

    ''' <summary>
    ''' While the three-turn animation of page 6 runs, its DoEvents lets clicks through; Run,
    ''' NextP, PrevP and SaveG must let the drawing finish undisturbed.
    ''' </summary>
    <Fact>
    Public Sub ButtonsClickedDuringTheAnimationDoNothing()
        OnUi(Sub()
                 WriteCam(NewDataDir(), 135, 35)
                 Using f = Started()
                     For page = 2 To 5
                         f.NextP.PerformClick()
                     Next
                     ClickDuring(f, f.NextP, f.Run, f.NextP, f.PrevP, f.SaveG)
                     Assert.Equal(6, Module1.P_page)
                     Assert.True(Module1.graphIsCreated)
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub SaveGWritesTheShownPageAsBmpAndCancelWritesNothing()
        OnUi(Sub()
                 Dim top = NewDataDir()
                 CopyShipped(Part, "PCAMDESIGNORF.DAT", top)
                 Using f = Started()
                     CheckSaveG(f, f.SaveG, f.SaveFileDialog1, f.PictureBox1, top, 114, 494)
                 End Using
             End Sub)
    End Sub

    <Fact>
    Public Sub PrintGSendsThePageToThePrinterAndCancelPrintsNothing()
        OnUi(Sub()
                 Dim top = NewDataDir()
                 CopyShipped(Part, "PCAMDESIGNORF.DAT", top)
                 Using f = Started()
                     CheckPrintG(f, f.PrintG)
                 End Using
             End Sub)
    End Sub

End Class
