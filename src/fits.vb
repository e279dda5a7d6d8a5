''' <summary>
''' Runs a side-scrolling shooter on one form, switching between a menu, play, a game-over name
''' entry and a pause state through the integer screen (1 menu, 2 playing, -1 lost, -3 paused, with
''' lscreen keeping the state to return to). Timers drive the scrolling background, the menu
''' slide-out and missile spawning, and the Refresh in AnimateCloud_Tick repaints gamebox. While
''' playing, its Paint handler runs collision and then draw_plane, which layers the plane, the
''' moving objects, the heart and an overlay from GetScore or lose into gamebox.Image. Input
''' handlers and timers write shared fields such as missiles, fires, lives, score and snd, and the
''' next frame reads them; draw_plane plays the sound whose code is in snd and then resets it to 0.
''' High scores are read from scores.dat on load through ScoresBinder and written again when a
''' finished game is confirmed with OK.
''' </summary>
Public Class FiTS
#Region "Variables"
    ''' <summary>
    ''' Marked serializable so the whole score list can be written to scores.dat with
    ''' BinaryFormatter.
    ''' </summary>
    <Serializable()> _
    Public Class giocatore
        Implements IComparable(Of giocatore)
        Public nome As String
        Public punti As Integer
        Public Sub New(ByVal _nome As String, ByVal _punti As Integer)
            nome = _nome
            punti = _punti
        End Sub
        ''' <summary>
        ''' Sorts in descending order of points: comparing 30 with 45 returns 1, so List.Sort puts
        ''' 45 first; equal scores return 0, and List.Sort does not keep ties in a fixed order.
        ''' </summary>
        Public Function CompareTo(ByVal other As giocatore) As Integer Implements IComparable(Of giocatore).CompareTo
            If Me.punti = other.punti Then Return 0
            If Me.punti < other.punti Then Return 1
            Return -1
        End Function
    End Class
    ' Consente di leggere da "scores.dat" solo la lista dei giocatori
    Private Class ScoresBinder
        Inherits System.Runtime.Serialization.SerializationBinder
        ''' <summary>
        ''' Resolves the name with its assembly and returns only List(Of giocatore), giocatore or
        ''' giocatore(); any other type, or a name that does not resolve to Nothing, throws, which
        ''' aborts Deserialize and sends FiTS_Load into its Catch.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            Dim t As Type = Type.GetType(typeName & ", " & assemblyName, False)
            If t Is GetType(List(Of giocatore)) OrElse t Is GetType(giocatore) OrElse t Is GetType(giocatore()) Then Return t
            Throw New System.Runtime.Serialization.SerializationException("Tipo non consentito: " & typeName)
        End Function
    End Class
    ''' <summary>
    ''' AnimateCloud scrolls the background and paces frames, DestroyMenu slides the menu off,
    ''' planeblink ends the invulnerable blink after 3 s, and addmissile spawns missiles.
    ''' </summary>
    WithEvents AnimateCloud As New Timer
    WithEvents DestroyMenu As New Timer
    WithEvents planeblink As New Timer
    WithEvents addmissile As New Timer
    ''' <summary>
    ''' onmenudestroyed says what follows the menu slide-out: 1 starts a game, 2 closes the form, -1
    ''' lets FormClosing go through, 0 does nothing. snd holds the sound code that the next
    ''' draw_plane plays.
    ''' </summary>
    Private screen, lscreen, destroymenuvalue, onmenudestroyed, lives, score, lastlifescore, incrementN, snd As Integer
    ''' <summary>
    ''' blink marks the invulnerable blinking period; lastisvisible flips every frame while it
    ''' lasts. lastdestroy, lastmissile and movecloud keep timer states across a pause, and addlife
    ''' is True while a heart is on screen.
    ''' </summary>
    Private blink, lastisvisible, lastdestroy, lastmissile, movecloud, gunasnd, addlife As Boolean
    Private lastpos, lifepos As Point ' Ultima posizione dell'aereo e posizione degli elementi
    Private playbtnsize, infobtnsize As SizeF 'Dimensione del testo play per la navigazione e informazioni
    ''' <summary>
    ''' Both lists hold top-left corners: missiles move left and fires move right in moveobjects.
    ''' </summary>
    Private missiles, fires As New List(Of Point)
    Private rand As New Random
    Private FFF_tusj As Drawing.Text.PrivateFontCollection
    Private memFont As IntPtr ' Memoria del font privato, liberata in Dispose
    Private nome As String
    Private scores As New List(Of giocatore)
#End Region
    ''' <summary>
    ''' The gamebox mouse events and the addmissile tick are attached here because these handlers
    ''' carry no Handles clause.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        AddHandler gamebox.MouseMove, AddressOf gamebox_MouseMove
        AddHandler gamebox.MouseClick, AddressOf gamebox_MouseClick
        AddHandler addmissile.Tick, AddressOf add_missile
    End Sub
    Public Sub FiTS_Load() Handles Me.Load
        If My.Computer.FileSystem.FileExists(My.Computer.FileSystem.CurrentDirectory & "\scores.dat") = True Then
            Dim f As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
            f.Binder = New ScoresBinder()
            ' The stream is closed after the Try block, so it is released on a failed read as
            ' well.
            Dim s As System.IO.Stream = New System.IO.FileStream(My.Computer.FileSystem.CurrentDirectory & "\scores.dat", IO.FileMode.Open)
            Try
                scores = CType(f.Deserialize(s), List(Of giocatore))
            Catch 'Se, per qualsiasi motivo, il file "scores.dat" viene danneggiato, "pulisce" la lista
                scores.Clear()
            End Try
            s.Close()
        End If
        FFF_tusj = New Drawing.Text.PrivateFontCollection()
        ' AddMemoryFont takes an unmanaged pointer, so the font bytes are copied out of the
        ' managed resource first. The collection reads that memory for as long as it lives.
        memFont = Runtime.InteropServices.Marshal.AllocCoTaskMem(My.Resources.font.Length)
        Runtime.InteropServices.Marshal.Copy(My.Resources.font, 0, memFont, My.Resources.font.Length)
        FFF_tusj.AddMemoryFont(memFont, My.Resources.font.Length)
        ' A transparent bitmap the size of gamebox, drawn over the background; every menu, frame
        ' and overlay is painted into it.
        gamebox.Image = New Bitmap(gamebox.Width, gamebox.Height)
        ' Intervalli dei timers
        AnimateCloud.Interval = 100
        DestroyMenu.Interval = 40
        planeblink.Interval = 3000
        lastisvisible = True
        CreateMenu()
    End Sub
    ''' <summary>
    ''' On the menu the first close is cancelled and turned into the slide-out with onmenudestroyed
    ''' = 2; MenuDestroyed then sets -1 and calls Close again, which this check lets through.
    ''' </summary>
    Public Sub FiTS_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If screen = 1 Then
            If onmenudestroyed <> -1 Then
                e.Cancel = True
                onmenudestroyed = 2
                DestroyMenu.Enabled = True
            End If
        ElseIf screen = 2 Or (screen = -3 And lscreen = 2) Then
            Dim response As DialogResult
            response = MessageBox.Show("Desidera davvero chiudere il gioco? La partita non sarà salvata", "Attenzione", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation)
            If response = Windows.Forms.DialogResult.No Then e.Cancel = True
        End If
    End Sub
    ' Quando il form perde il focus mette il gioco in pausa
    Private Sub FiTS_GotFocus() Handles Me.GotFocus
        If screen = -3 Then pause()
    End Sub
    Private Sub FiTS_LostFocus() Handles Me.LostFocus
        If Not screen = -3 Then pause()
    End Sub
#Region "Menus"
    ''' <summary>
    ''' Disegna il gioco ad ogni frame
    ''' </summary>
    Public Sub gamebox_Paint() Handles gamebox.Paint
        ' Collisions are resolved before drawing, so objects removed in this frame are not
        ' painted.
        If screen = 2 Then
            collision()
            draw_plane(lastpos, True)
            If lives <= 0 Then
                screen = -1
                ' Stops spawning once the game is lost; the lost screen is then redrawn by the
                ' KeyPress handler.
                addmissile.Enabled = False
            End If
        End If
    End Sub
    ' Ruolo di navigazione sotto menu principale
    Public Sub CreateMenu()
        ' Restarts the slide-out countdown from the full height for the next DestroyMenu run.
        destroymenuvalue = gamebox.Height
        screen = 1
        AnimateCloud.Enabled = True
        Dim g As Graphics = Graphics.FromImage(gamebox.Image)
        ' These sizes become the click areas that gamebox_MouseClick tests at the same positions
        ' the labels are drawn at (450,250 and 475,425).
        playbtnsize = g.MeasureString("Play", New Font(FFF_tusj.Families(0), 100))
        infobtnsize = g.MeasureString("Istruzioni", New Font(FFF_tusj.Families(0), 30))
        g.Clear(Color.Transparent)
        ' Centres the logo horizontally: with an 800 px image and a 400 px logo it starts at x =
        ' 200.
        g.DrawImage(My.Resources.logo, New Rectangle(New Point(((Me.gamebox.Image.Width - My.Resources.logo.Width) / 2), 10), My.Resources.logo.Size))
        g.DrawImage(My.Resources.punteggi, New Rectangle(New Point(13, Me.gamebox.Image.Height - My.Resources.punteggi.Height - 13), My.Resources.punteggi.Size))
        ' Each entry goes 50 px below the previous one under the scores header, with the name at x
        ' = 26 and the points at x = 276.
        For i = 0 To scores.Count - 1
            g.DrawString(scores(i).nome, New Font(FFF_tusj.Families(0), 40), Brushes.White, New Point(26, Me.gamebox.Image.Height - My.Resources.punteggi.Height - 6 + 50 * (i + 1)))
            g.DrawString(scores(i).punti, New Font(FFF_tusj.Families(0), 40), Brushes.White, New Point(276, Me.gamebox.Image.Height - My.Resources.punteggi.Height - 6 + 50 * (i + 1)))
        Next
        g.DrawString("Play", New Font(FFF_tusj.Families(0), 100), Brushes.Black, New Point(450, 250))
        g.DrawString("Istruzioni", New Font(FFF_tusj.Families(0), 30), Brushes.Black, New Point(475, 425))
        Dim s As SizeF = g.MeasureString("Paolo Neri", New Font(FFF_tusj.Families(0), 20))
        g.DrawString("Paolo Neri", New Font(FFF_tusj.Families(0), 20), Brushes.Black, New Point(gamebox.Width - s.Width, gamebox.Height - s.Height))
        g.Dispose()
        ' The menu music loops until newgame stops it.
        My.Computer.Audio.Play(My.Resources.audio, AudioPlayMode.BackgroundLoop)
    End Sub
    'Nuovo gioco
    Public Sub newgame()
        My.Computer.Audio.Stop()
        lives = 3
        score = 0
        lastlifescore = 0
        nome = ""
        screen = 2
        ' Each game starts spawning every 5 s; add_missile shortens this step by step.
        addmissile.Interval = 5000
        addmissile.Enabled = True
        missiles.Clear()
        fires.Clear()
        ' planeblink is off here, so this call turns on the 3 s invulnerable blinking at the
        ' start.
        plane_blink()
        snd = 1
    End Sub
    ' Mostra il punteggio sul gioco
    Public Function GetScore() As Bitmap
        Dim textarea As New Bitmap(gamebox.Image.Width, gamebox.Image.Height)
        ' Away from play an empty transparent bitmap is returned, so drawing it changes nothing.
        If Not screen = 2 Then Return textarea
        Dim og As Graphics = Graphics.FromImage(textarea)
        og.DrawString("Punteggio: " & score, New Font(FFF_tusj.Families(0), 20), Brushes.Red, New Point(10, 10))
        og.DrawString("Vite: " & lives, New Font(FFF_tusj.Families(0), 20), Brushes.Red, New Point(gamebox.Image.Width - 100, 10))
        ' Shots left are 10 minus those in flight: with 3 fires on screen it shows 7.
        og.DrawString(10 - fires.Count & " proiettili rimanenti", New Font(FFF_tusj.Families(0), 15), Brushes.Red, New Point(gamebox.Width - 225, gamebox.Height - 25))
        og.Flush()
        og.Dispose()
        Return textarea
    End Function
    ' Inserimento in scores
    Public Function lose() As Bitmap
        Dim textarea As New Bitmap(gamebox.Image.Width, gamebox.Image.Height)
        Dim og As Graphics = Graphics.FromImage(textarea)
        ' The lines tile repeats every 150 px.
        For y = 0 To gamebox.Image.Height Step 150
            For x = 0 To gamebox.Image.Width Step 150
                og.DrawImage(My.Resources.lines, New Rectangle(New Point(x, y), My.Resources.lines.Size))
            Next
        Next
        og.DrawString("Hai perso!", New Font(FFF_tusj.Families(0), 70), Brushes.White, New Point(150, 10))
        og.DrawString("Inserisci il tuo nome:", New Font(FFF_tusj.Families(0), 20), Brushes.White, New Point(260, 200))
        og.DrawString("OK", New Font(FFF_tusj.Families(0), 25), Brushes.Lime, New Point(10, 500))
        og.DrawString("Annulla", New Font(FFF_tusj.Families(0), 25), Brushes.Red, New Point(640, 500))
        ' The name typed so far is measured so that it can be drawn centred in gamebox.
        Dim size As SizeF = og.MeasureString(nome, New Font(FFF_tusj.Families(0), 30))
        og.DrawString(nome, New Font(FFF_tusj.Families(0), 30), Brushes.LightBlue, New PointF((gamebox.Width - size.Width) / 2, (gamebox.Height - size.Height) / 2))
        og.Flush()
        og.Dispose()
        Return textarea
    End Function
    Public Sub AnimateCloud_Tick() Handles AnimateCloud.Tick
        ' The tick that stops the timer still scrolls the background one last time.
        If screen = -1 Then AnimateCloud.Enabled = False ' blocca il background se si è persa la partita.
        Dim img As New Bitmap(gamebox.BackgroundImage)
        Dim og As Graphics = Graphics.FromImage(Me.gamebox.BackgroundImage)
        ' Drawing the copy 1 px to the left and a second copy right after its right edge makes the
        ' column that scrolls off the left side come back on the right, so the background loops.
        og.DrawImage(img, New Rectangle(New Point(-1, 0), img.Size))
        og.DrawImage(img, New Rectangle(New Point(img.Width - 1, 0), img.Size))
        og.Dispose()
        img.Dispose()
        ' Repaints every 100 ms, which makes this timer the game's frame clock through
        ' gamebox_Paint.
        Me.Refresh()
    End Sub
    Public Sub DestroyMenu_Tick() Handles DestroyMenu.Tick
        Dim snapshot As New Bitmap(gamebox.Image)
        Dim og As Graphics = Graphics.FromImage(gamebox.Image)
        og.Clear(Color.Transparent)
        ' Each 40 ms tick moves the menu 10 px down. For a 600 px image the counter falls 600,
        ' 590, … and goes below -10 after 62 ticks, about 2.5 s.
        og.DrawImage(snapshot, New Rectangle(New Point(0, 10), snapshot.Size))
        og.Dispose()
        snapshot.Dispose()
        destroymenuvalue = destroymenuvalue - 10
        If destroymenuvalue < -10 Then
            destroymenuvalue = gamebox.Image.Height
            DestroyMenu.Enabled = False
            MenuDestroyed()
        End If
    End Sub
    Public Sub MenuDestroyed()
        If onmenudestroyed = 1 Then
            newgame()
        ElseIf onmenudestroyed = 2 Then
            onmenudestroyed = -1 ' Permetto al form di chiudersi definitivamente
            Close()
        End If
        ' Close raises FormClosing at once, while the value is still -1, so resetting to 0
        ' afterwards does not block the close.
        onmenudestroyed = 0
    End Sub
    ' Clicks choose Play or Istruzioni on the menu, shoot while playing, and save or drop the
    ' score on game over.
    Private Sub gamebox_MouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' Clicks are ignored while the menu is already sliding off.
        If screen = 1 And DestroyMenu.Enabled = False Then
            If New RectangleF(New PointF(450, 250), playbtnsize).Contains(e.Location) Then
                onmenudestroyed = 1
                DestroyMenu.Enabled = True
            ElseIf New RectangleF(New PointF(475, 425), infobtnsize).Contains(e.Location) Then
                MessageBox.Show("Muovi l'aereo con il mouse e clicca per sparare (al massimo 10 proiettili in volo). Ogni missile abbattuto vale 15 punti, ogni missile che colpisce l'aereo toglie una vita. Prendi i cuori per avere una vita in più. Premi P per la pausa.", "Istruzioni", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        ElseIf screen = 2 Then
            ' At most 10 shots in flight; each starts at the plane's right edge, halfway down its
            ' height.
            If fires.Count < 10 Then
                fires.Add(New Point(lastpos.X + My.Resources.plane.Width, lastpos.Y + My.Resources.plane.Height \ 2))
                snd = 2
            End If
        ElseIf screen = -1 Then
            ' "OK" and "Annulla" are measured with the font that lose() draws them with.
            Dim g As Graphics = Graphics.FromImage(gamebox.Image)
            Dim okbtnsize As SizeF = g.MeasureString("OK", New Font(FFF_tusj.Families(0), 25))
            Dim cancelbtnsize As SizeF = g.MeasureString("Annulla", New Font(FFF_tusj.Families(0), 25))
            g.Dispose()
            If New RectangleF(New PointF(10, 500), okbtnsize).Contains(e.Location) Then
                ' The name may be empty if nothing was typed.
                scores.Add(New giocatore(nome, score))
                scores.Sort()
                Dim f As System.Runtime.Serialization.IFormatter = New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
                ' FileMode.Create replaces the previous file with the whole sorted list.
                Dim s As System.IO.Stream = New System.IO.FileStream(My.Computer.FileSystem.CurrentDirectory & "\scores.dat", IO.FileMode.Create)
                f.Serialize(s, scores)
                s.Close()
                CreateMenu()
            ElseIf New RectangleF(New PointF(640, 500), cancelbtnsize).Contains(e.Location) Then
                CreateMenu()
            End If
        End If
    End Sub
#End Region
#Region "Game"
    ''' <summary>
    ''' Toggles: the first call starts blinking and the 3 s timer, whose tick calls this again to
    ''' end the blink and show the plane steadily. During blink, collision ignores missile hits.
    ''' </summary>
    Public Sub plane_blink() Handles planeblink.Tick
        If planeblink.Enabled = True Then
            planeblink.Enabled = False
            blink = False
            lastisvisible = True
        Else
            planeblink.Enabled = True
            blink = True
        End If
    End Sub
    Public Sub draw_plane(ByVal pos As Point, Optional ByVal clear As Boolean = False) 'pulisce tutto il disegno per disegnare il nuovo frame
        Dim gameover As Boolean
        Dim g As Graphics = Graphics.FromImage(gamebox.Image)
        If clear = True Then g.Clear(Color.Transparent)
        ' While blinking, the plane is drawn only on every other frame.
        If blink = True Then
            If lastisvisible = True Then
                lastisvisible = False
            Else
                lastisvisible = True
                g.DrawImage(My.Resources.plane, New Rectangle(pos, My.Resources.plane.Size))
            End If
        Else
            g.DrawImage(My.Resources.plane, New Rectangle(pos, My.Resources.plane.Size))
        End If
        Dim objects As Bitmap
        ' Objects move only while playing; on the lost screen they are drawn where they stopped,
        ' as a backdrop.
        If screen = 2 Then
            objects = moveobjects()
        ElseIf screen = -1 Then
            objects = moveobjects(False)
        Else
            objects = New Bitmap(gamebox.Image.Width, gamebox.Image.Height)
        End If
        g.DrawImage(objects, New Rectangle(New Point(0, 0), objects.Size))
        objects.Dispose()
        If addlife = True Then g.DrawImage(My.Resources.heart, New Rectangle(lifepos, My.Resources.heart.Size))
        Dim gamescreen As Bitmap
        If screen = 2 Then
            ' When lives reach 0 this frame switches to the lost screen and draws the name entry
            ' overlay.
            If lives > 0 Then
                gamescreen = GetScore()
            Else
                gameover = True
                screen = -1
                gamescreen = lose()
            End If
        ElseIf screen = -1 Then
            gamescreen = lose()
        Else
            gamescreen = New Bitmap(gamebox.Image.Width, gamebox.Image.Height)
        End If
        g.DrawImage(gamescreen, New Rectangle(New Point(0, 0), gamescreen.Size))
        gamescreen.Dispose()
        g.Dispose()
        If gameover = True Then
            My.Computer.Audio.Play(My.Resources.gameover, AudioPlayMode.Background)
        End If
        ' Only one sound code is kept per frame, so a later assignment to snd before this frame
        ' replaces an earlier one.
        If snd = 1 Then
            My.Computer.Audio.Play(My.Resources.startgame, AudioPlayMode.Background)
        ElseIf snd = 2 Then
            My.Computer.Audio.Play(My.Resources.gun, AudioPlayMode.Background)
        ElseIf snd = 3 Then
            My.Computer.Audio.Play(My.Resources.explosion, AudioPlayMode.Background)
        ElseIf snd = 4 Then
            My.Computer.Audio.Play(My.Resources.showheart, AudioPlayMode.Background)
        ElseIf snd = 5 Then
            My.Computer.Audio.Play(My.Resources.getheart, AudioPlayMode.Background)
        End If
        snd = 0
    End Sub
    ''' <summary>
    ''' Muove tutti gli oggetti con delle direzioni prestabilite
    ''' </summary>
    ''' <param name="move">Determina la presenza degli oggetti o se spostarli ad ogni chiamata (Volendoli usare come background per dei menu)</param>
    ''' <returns>Restituisce l'immagine degli oggetti da disegnare nella funzione draw_plane</returns>
    Public Function moveobjects(Optional ByVal move As Boolean = True) As Bitmap
        Dim elements As New Bitmap(gamebox.Image.Width, gamebox.Image.Height)
        Dim g As Graphics = Graphics.FromImage(elements)
        ' Loops run backwards so that RemoveAt does not skip the next element.
        For i = missiles.Count - 1 To 0 Step -1
            ' Missiles further left than -107 are dropped instead of moved.
            If missiles(i).X < -107 Then
                missiles.RemoveAt(i)
                Continue For
            End If
            ' Each frame moves missiles 5 px left and fires 5 px right.
            If move = True Then missiles(i) = New Point(missiles(i).X - 5, missiles(i).Y)
            g.DrawImage(My.Resources.missile, New Rectangle(missiles(i), My.Resources.missile.Size))
        Next
        For i = fires.Count - 1 To 0 Step -1
            If fires(i).X > gamebox.Image.Width Then
                fires.RemoveAt(i)
                Continue For
            End If
            If move = True Then fires(i) = New Point(fires(i).X + 5, fires(i).Y)
            g.DrawImage(My.Resources.fire, New Rectangle(fires(i), My.Resources.fire.Size))
        Next
        g.Dispose()
        Return elements
    End Function
    ' The plane follows the pointer while playing.
    Private Sub gamebox_MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs)
        ' The plane's top-left corner follows the pointer; collisions and new shots use this
        ' position.
        If screen = 2 Then lastpos = e.Location
    End Sub
    ''' <summary>
    ''' Adds a missile at the right edge at a random height and brings the next one sooner, down
    ''' to one a second. Every 150 points a heart appears at a random place.
    ''' </summary>
    Private Sub add_missile()
        ' The random top keeps the whole missile inside the height.
        missiles.Add(New Point(gamebox.Image.Width, rand.Next(gamebox.Image.Height - My.Resources.missile.Height)))
        ' The interval drops by 200 ms each spawn, 5000, 4800, … down to 1000 after 20 spawns, and
        ' then stays there.
        If addmissile.Interval > 1000 Then addmissile.Interval = addmissile.Interval - 200
        ' A heart appears only if none is showing and the score has grown by 150 since the last
        ' one: at 165 with lastlifescore 0 a heart appears and the next needs 315.
        If addlife = False And score - lastlifescore >= 150 Then
            lastlifescore = score
            lifepos = New Point(rand.Next(gamebox.Image.Width - My.Resources.heart.Width), rand.Next(gamebox.Image.Height - My.Resources.heart.Height))
            addlife = True
            snd = 4
        End If
    End Sub
#End Region
#Region "Collision"
    Public Function plane_collision(ByVal rect As Rectangle) As Boolean ' Questa funzione serve a confrontare l'oggetto con le parti dell'aereo
        ' Six rectangles placed relative to lastpos follow the plane's outline; a hit on any of
        ' them counts as a collision.
        Dim plane_body As Point = New Point(lastpos.X + 47, lastpos.Y + 58)
        Dim plane_tail As Point = New Point(lastpos.X, lastpos.Y + 28)
        Dim head_section As Point = New Point(lastpos.X + 76, lastpos.Y)
        Dim main_cockpit As Point = New Point(lastpos.X + 139, lastpos.Y + 44)
        Dim under_body_area As Point = New Point(lastpos.X + 71, lastpos.Y + 94)
        Dim under_body_front As Point = New Point(lastpos.X + 139, lastpos.Y + 94)
        Return (New Rectangle(plane_body, New Size(195, 35))).IntersectsWith(rect) Or (New Rectangle(plane_tail, New Size(47, 68))).IntersectsWith(rect) Or (New Rectangle(head_section, New Size(63, 58))).IntersectsWith(rect) Or (New Rectangle(main_cockpit, New Size(14, 14))).IntersectsWith(rect) Or (New Rectangle(under_body_area, New Size(68, 70))).IntersectsWith(rect) Or (New Rectangle(under_body_front, New Size(23, 23))).IntersectsWith(rect)
    End Function
    Public Sub collision()
        ' A heart that touches the plane gives a life and disappears.
        If addlife = True And plane_collision(New Rectangle(lifepos, My.Resources.heart.Size)) = True Then
            lives = lives + 1
            addlife = False
            snd = 5
        End If
        For p As Integer = missiles.Count - 1 To 0 Step -1
            ' A shot that touches a missile removes both and scores 15. The GoTo skips the plane
            ' check, which would otherwise read the missile already removed at this index.
            For f As Integer = fires.Count - 1 To 0 Step -1
                If (New Rectangle(missiles(p), My.Resources.missile.Size)).IntersectsWith(New Rectangle(fires(f), My.Resources.fire.Size)) Then
                    fires.RemoveAt(f)
                    missiles.RemoveAt(p)
                    score = score + 15
                    snd = 3
                    GoTo NextMissile
                End If
            Next
            ' While blinking the plane cannot be hit.
            If blink = False AndAlso plane_collision(New Rectangle(missiles(p), My.Resources.missile.Size)) = True Then
                lives = lives - 1
                ' A hit that leaves lives restarts the blinking and removes the missile. The last
                ' hit leaves the missile in place, plays the explosion directly and clears snd, so
                ' draw_plane switches to the lost screen without another queued sound.
                If lives > 0 Then
                    plane_blink()
                    missiles.RemoveAt(p)
                    snd = 3
                Else
                    snd = 0
                    My.Computer.Audio.Play(My.Resources.explosion, AudioPlayMode.Background)
                End If
            End If
NextMissile:
        Next
    End Sub
#End Region
#Region "Pause"
    ''' <summary>
    ''' Resuming restores the screen and the three timers saved at pause time.
    ''' </summary>
    Public Sub pause()
        If screen = -3 Then ' è in pausa
            addmissile.Enabled = lastmissile
            screen = lscreen '' torna allo schermo precedentemente figurato
            AnimateCloud.Enabled = movecloud
            DestroyMenu.Enabled = lastdestroy
        Else 'Va in pausa
            lscreen = screen
            movecloud = AnimateCloud.Enabled
            lastdestroy = DestroyMenu.Enabled
            lastmissile = addmissile.Enabled
            screen = -3
            AnimateCloud.Enabled = False
            addmissile.Enabled = False
            DestroyMenu.Enabled = False
            ' A pause that comes during the closing slide-out closes the form at once instead.
            If onmenudestroyed = 2 Then ' Se stava andando a chiudersi:
                onmenudestroyed = -1
                Close()
            End If
        End If
    End Sub
#End Region
    Private Sub FiTS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        If screen = -1 Then
            ' Backspace removes the last character; the Catch covers an empty name, where
            ' Remove(-1) throws.
            If e.KeyChar = ControlChars.Back Then
                Try
                    nome = nome.Remove(nome.Length - 1)
                Catch
                    nome = ""
                End Try
            Else
                nome = nome & e.KeyChar
            End If
            ' Names are cut to 20 characters.
            If nome.Length > 20 Then
                nome = nome.Remove(20)
            End If
            ' gamebox_Paint draws nothing on the lost screen, so the name entry is redrawn here
            ' after each key.
            draw_plane(lastpos, True)
            Me.Refresh()
        ElseIf screen = 2 Or screen = -3 Then
            ' P toggles the pause both while playing and while paused.
            Select Case e.KeyChar.ToString.ToLower
                Case "p"
                    pause()
            End Select
        End If
    End Sub
End Class
