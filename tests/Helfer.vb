Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real frmHaupt as the program joins it, with its list file in Documents, which is $HOME
''' under Mono: the test command points HOME at a temporary folder. The form is shown and the Windows
''' Forms queue pumped while its async handlers run.
''' </summary>
Module Helfer
    Public ReadOnly Dokumente As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
    Public ReadOnly ListenPfad As String = Path.Combine(Dokumente, "computer_liste.txt")

    Public Function Starte(ParamArray zeilen() As String) As frmHaupt
        If Not Dokumente.StartsWith(Path.GetTempPath()) Then Throw New InvalidOperationException("HOME muss ein temporärer Ordner sein")
        If Not Net.Dns.GetHostAddresses(Net.Dns.GetHostName()).Any(Function(ip) ip.ToString() = "10.77.0.1") Then Throw New InvalidOperationException("nur im Testnetz (stubs/testnetz.sh)")
        File.Delete(ListenPfad)
        If zeilen.Length > 0 Then File.WriteAllLines(ListenPfad, zeilen)
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        Dim form As New frmHaupt()
        form.Show()
        Return form
    End Function

    ''' <summary>Stops the 30 s refresh, which would go on ticking after Close, and closes the form.</summary>
    Public Sub Schliesse(form As frmHaupt)
        Zeitgeber(form).Stop()
        form.Close()
    End Sub

    Public Function Zeitgeber(form As frmHaupt) As System.Windows.Forms.Timer
        Return CType(GetType(frmHaupt).GetProperty("refreshTimer", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), System.Windows.Forms.Timer)
    End Function

    Public Function Datei() As String()
        Return File.ReadAllLines(ListenPfad)
    End Function

    Public Function Eintraege(form As frmHaupt) As String()
        Return form.lstComputers.Items.Cast(Of Object)().Select(Function(o) o.ToString()).ToArray()
    End Function

    ''' <summary>Pumps the queue until the condition holds; fails after the given seconds.</summary>
    Public Sub Warte(bedingung As Func(Of Boolean), Optional sekunden As Integer = 15)
        Dim uhr = Stopwatch.StartNew()
        While Not bedingung()
            If uhr.Elapsed.TotalSeconds > sekunden Then Throw New TimeoutException("Bedingung nicht erreicht")
            Application.DoEvents()
            Thread.Sleep(20)
        End While
    End Sub

    Public Function Status(form As frmHaupt) As Dictionary(Of String, String)
        Return CType(GetType(frmHaupt).GetField("computerStatusDict", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Dictionary(Of String, String))
    End Function

    ''' <summary>Calls one of the form's own private handlers.</summary>
    Public Sub Rufe(form As frmHaupt, name As String, ParamArray argumente() As Object)
        GetType(frmHaupt).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, argumente)
    End Sub

    ''' <summary>
    ''' Runs the action, which opens a modal window of the given type, hands that window to antworte
    ''' (which closes it) and returns it; Nothing where no such window opened.
    ''' </summary>
    Public Function Modal(aktion As Action, typName As String, antworte As Action(Of Form)) As Form
        Dim gefunden As Form = Nothing
        Dim uhr As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler uhr.Tick, Sub()
                                 gefunden = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = typName AndAlso f.Visible)
                                 If gefunden IsNot Nothing Then
                                     uhr.Stop()
                                     antworte(gefunden)
                                 End If
                             End Sub
        uhr.Start()
        aktion()
        uhr.Stop()
        Return gefunden
    End Function

    ''' <summary>Runs the action, answers the message box it opens and returns its caption.</summary>
    Public Function Box(aktion As Action, Optional antwort As DialogResult = DialogResult.OK) As String
        Return Modal(aktion, "MessageBoxForm", Sub(f) f.DialogResult = antwort)?.Text
    End Function
End Module
