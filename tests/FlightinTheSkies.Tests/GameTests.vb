' Drives FiTS as its events would: the form is shown, so FiTS_Load runs, and clicks, moves, keys
' and timer ticks go through the controls' own On... methods. Private state is read by reflection.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Tests the FiTS form by driving it the way its events would, with a fresh temporary folder as the
''' current directory for each test so that scores.dat starts absent unless Save writes one. Start
''' must run first, because Click, Move, Tick and Type all read the form's private fields by
''' reflection. Play builds on Start, and Lose builds on Play. Results are checked by reading
''' private fields, and Dispose throws away the form and the folder.
''' </summary>
Public Class GameTests
    Implements IDisposable
    ''' <summary>
    ''' Instance members, both public and non-public, so that private fields and protected On...
    ''' methods can be reached.
    ''' </summary>
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private game As FiTS

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' The current directory is process-wide, which is why the assembly turns off parallel
        ' tests; relative file paths used by the form then resolve into this test's folder.
        Environment.CurrentDirectory = folder
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If game IsNot Nothing Then game.Dispose()
        ' Moves out of the folder first, so that it is no longer the process's current directory
        ' when it is deleted.
        Environment.CurrentDirectory = Path.GetTempPath()
        Directory.Delete(folder, True)
    End Sub

    Private Function Field(ByVal o As Object, ByVal name As String) As Object
        ' Tries the exact name, then the name with a leading underscore. If neither exists, f is
        ' Nothing and GetValue throws.
        Dim f As FieldInfo = If(o.GetType().GetField(name, Flags), o.GetType().GetField("_" & name, Flags))
        Return f.GetValue(o)
    End Function

    Private Sub Raise(ByVal o As Object, ByVal method As String, ByVal e As EventArgs)
        ' The overload is chosen by e's exact runtime type, so MouseEventArgs selects the
        ' OnMouseClick(MouseEventArgs) overload.
        o.GetType().GetMethod(method, Flags, Nothing, {e.GetType()}, Nothing).Invoke(o, {e})
    End Sub

    Private Sub Start()
        game = New FiTS()
        ' Show raises Load, so FiTS_Load has already set up the fields before any helper reads
        ' them.
        game.Show()
    End Sub

    Private Sub Click(ByVal x As Integer, ByVal y As Integer)
        ' A single left click at gamebox client coordinates, with no wheel delta.
        Raise(Field(game, "gamebox"), "OnMouseClick", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
    End Sub

    Private Sub Move(ByVal x As Integer, ByVal y As Integer)
        Raise(Field(game, "gamebox"), "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, x, y, 0))
    End Sub

    Private Sub Type(ByVal text As String)
        For Each c As Char In text
            ' Each character goes through the form's own OnKeyPress, so ChrW(8) arrives as a
            ' backspace just as typed.
            Raise(game, "OnKeyPress", New KeyPressEventArgs(c))
        Next
    End Sub

    Private Sub Tick(ByVal timer As String)
        Raise(Field(game, timer), "OnTick", EventArgs.Empty)
    End Sub

    ' Play on the menu; the menu scrolls away tick by tick and the game starts.
    Private Sub Play()
        Start()
        Click(451, 251)
        ' Waits until the DestroyMenu timer turns itself off; until then, each call sends one
        ' tick.
        While Field(game, "DestroyMenu").Enabled
            Tick("DestroyMenu")
        End While
    End Sub

    ' The start's blinking over, a missile hits the plane on its last life.
    Private Sub Lose()
        Play()
        Tick("planeblink")
        ' Field can only read, so lives is written directly. Point(50, 60) is the offset
        ' AHeartGivesALife subtracts from the heart, so with the pointer never moved the missile
        ' lands on the plane.
        game.GetType().GetField("lives", Flags).SetValue(game, 1)
        Field(game, "missiles").Add(New Point(50, 60))
        game.gamebox_Paint()
    End Sub

    Private Sub Save(ByVal graph As Object)
        Using s As New FileStream(Path.Combine(folder, "scores.dat"), FileMode.Create)
            ' Writes with BinaryFormatter to scores.dat in the folder, which is where the form
            ' reads from.
            Dim f As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
            f.Serialize(s, graph)
        End Using
    End Sub

    Private Function Names() As String()
        Return CType(Field(game, "scores"), List(Of FiTS.giocatore)).Select(Function(g) g.nome).ToArray()
    End Function

    <Fact>
    Public Sub StartsOnTheMenu()
        ' The nonPublic flag lets Activator use the application object's non-public constructor,
        ' and OnCreateMainForm then supplies the startup form, so the test checks which form the
        ' program opens with.
        Dim app As Object = Activator.CreateInstance(GetType(FiTS).Assembly.GetType("Flight_in_The_Skies.My.MyApplication"), True)
        app.GetType().GetMethod("OnCreateMainForm", Flags).Invoke(app, Nothing)
        game = app.GetType().GetProperty("MainForm", Flags).GetValue(app)
        game.Show()
        Assert.Equal(1, Field(game, "screen"))
        Dim menu As Bitmap = Field(game, "gamebox").Image
        ' Full alpha at the top centre shows the menu image was drawn there.
        Assert.Equal(255, menu.GetPixel(menu.Width \ 2, 20).A)
    End Sub

    <Fact>
    Public Sub ReadsTheSavedScores()
        Save(New List(Of FiTS.giocatore) From {New FiTS.giocatore("Anna", 90), New FiTS.giocatore("Bea", 30)})
        Start()
        Assert.Equal({"Anna", "Bea"}, Names())
    End Sub

    <Fact>
    Public Sub ForgetsADamagedScoresFileAndRefusesOtherTypes()
        ' The text is not a BinaryFormatter stream, and loading must leave the scores list empty
        ' rather than fail.
        File.WriteAllText(Path.Combine(folder, "scores.dat"), "non è un elenco")
        Start()
        Assert.Empty(Names())
        Dim binder As Runtime.Serialization.SerializationBinder = Activator.CreateInstance(GetType(FiTS).GetNestedType("ScoresBinder", Flags), True)
        ' The binder must refuse a List(Of String) even though it is also a list type.
        Assert.Throws(Of Runtime.Serialization.SerializationException)(Function() binder.BindToType("mscorlib", GetType(List(Of String)).FullName))
    End Sub

    <Fact>
    Public Sub PPausesAndResumes()
        Play()
        Type("p")
        ' Lowercase p pauses, giving screen -3 and stopping the missile timer; uppercase P resumes
        ' and restarts the timers.
        Assert.Equal(-3, Field(game, "screen"))
        Assert.False(Field(game, "addmissile").Enabled)
        Type("P")
        Assert.Equal(2, Field(game, "screen"))
        Assert.True(Field(game, "AnimateCloud").Enabled)
        Assert.True(Field(game, "addmissile").Enabled)
    End Sub

    <Fact>
    Public Sub ClosingFromTheMenuScrollsItAwayFirst()
        Start()
        game.Close()
        ' Closing from the menu does not take effect at once; the form is still visible until
        ' DestroyMenu finishes.
        Assert.True(game.Visible)
        While Field(game, "DestroyMenu").Enabled
            Tick("DestroyMenu")
        End While
        Assert.False(game.Visible)
    End Sub

    <Fact>
    Public Sub PlayStartsANewGame()
        Play()
        Assert.Equal(2, Field(game, "screen"))
        Assert.Equal(3, Field(game, "lives"))
        Assert.True(Field(game, "addmissile").Enabled)
    End Sub

    <Fact>
    Public Sub ThePlaneFollowsThePointer()
        Play()
        Move(120, 80)
        Assert.Equal(New Point(120, 80), Field(game, "lastpos"))
    End Sub

    <Fact>
    Public Sub ShootsAtMostTenAtOnce()
        Play()
        For i = 1 To 11
            ' Eleven clicks, but only ten shots are kept.
            Click(300, 300)
        Next
        Assert.Equal(10, Field(game, "fires").Count)
        Assert.Equal(2, Field(game, "snd"))
    End Sub

    <Fact>
    Public Sub MissilesComeFromTheRightEdgeEverSooner()
        Play()
        Tick("addmissile")
        ' Each new missile starts at X equal to the image width. After 31 ticks the interval has
        ' dropped from below 5000 to a floor of 1000.
        Assert.Equal(Field(game, "gamebox").Image.Width, Field(game, "missiles")(0).X)
        Assert.True(Field(game, "addmissile").Interval < 5000)
        For i = 1 To 30
            Tick("addmissile")
        Next
        Assert.Equal(1000, Field(game, "addmissile").Interval)
    End Sub

    ' Frames and cloud steps dispose of the full-size images they make; else the process would grow
    ' by megabytes a frame, as nothing asks the collector for that unmanaged memory.
    <Fact>
    Public Sub FramesFreeTheirImages()
        Play()
        ' Checks that 100 cloud steps and frames together grow the working set by less than 100
        ' MB.
        Dim before As Long = Process.GetCurrentProcess().WorkingSet64
        For i = 1 To 100
            Tick("AnimateCloud")
            game.gamebox_Paint()
        Next
        Assert.InRange(Process.GetCurrentProcess().WorkingSet64 - before, Long.MinValue, 100000000L)
    End Sub

    <Fact>
    Public Sub AShotBringsAMissileDown()
        Play()
        Move(100, 300)
        ' The shot's position is taken from fires(0), not from the click point, and a missile is
        ' put exactly there so that the next frame scores 15.
        Click(0, 0)
        Field(game, "missiles").Add(Field(game, "fires")(0))
        game.gamebox_Paint()
        Assert.Equal(15, Field(game, "score"))
        Assert.Empty(Field(game, "missiles"))
    End Sub

    <Fact>
    Public Sub AMissileOnThePlaneTakesALife()
        Play()
        Tick("planeblink")
        Field(game, "missiles").Add(New Point(50, 60))
        game.gamebox_Paint()
        Assert.Equal(2, Field(game, "lives"))
        Assert.True(Field(game, "planeblink").Enabled)
    End Sub

    <Fact>
    Public Sub AHeartGivesALife()
        Play()
        ' A score of 150 makes the next addmissile tick set lifepos. The pointer is then placed so
        ' the plane, offset by (50, 60), meets it.
        game.GetType().GetField("score", Flags).SetValue(game, 150)
        Tick("addmissile")
        Dim heart As Point = Field(game, "lifepos")
        Move(heart.X - 50, heart.Y - 60)
        game.gamebox_Paint()
        Assert.Equal(4, Field(game, "lives"))
        Assert.False(Field(game, "addlife"))
    End Sub

    <Fact>
    Public Sub OkSavesTheNameAndScoreBestFirst()
        Save(New List(Of FiTS.giocatore) From {New FiTS.giocatore("Bea", 30)})
        Lose()
        Assert.Equal(-1, Field(game, "screen"))
        game.GetType().GetField("score", Flags).SetValue(game, 45)
        ' "Annaa" with a backspace becomes "Anna", and 45 beats 30, so Anna is listed first once
        ' Start reloads the file.
        Type("Annaa" & ChrW(8))
        Click(11, 501)
        Assert.Equal(1, Field(game, "screen"))
        game.Dispose()
        Start()
        Assert.Equal({"Anna", "Bea"}, Names())
    End Sub

    <Fact>
    Public Sub AnnullaSavesNothing()
        Lose()
        Type(New String("x"c, 25))
        ' Typing 25 characters keeps only 20.
        Assert.Equal(20, Field(game, "nome").Length)
        Click(641, 501)
        Assert.Equal(1, Field(game, "screen"))
        Assert.False(File.Exists(Path.Combine(folder, "scores.dat")))
    End Sub
End Class
