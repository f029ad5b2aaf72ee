' Message strings for the module, mostly German, used as prompts, reject messages and error
' messages by the other partial file. They are public fields rather than constants, so any code
' can replace them at run time.
Partial Module basCADComDotNET

#Region " Constants "
    Public txTELVOVAN As String = "CALDATEC-TELVOVAN"
    Public txtVersion As String = ""
    Public txIniFileNotFound As String = "INI-Datei wurde nicht gefunden oder ist unvollständig"
    Public txLimDbError As String = "Fehler bei Zugriff auf LIM-Datenbank"
    Public txLimited As String = "Diese Funktion ist mit dieser Lizenz nicht freigeschaltet"
    Public txDimSystem As String = "Sie verwenden Bemassungs-Stile ohne automatische Skalierung, d.h. pro Massstab einen anderen Stil. Möchten Sie diese Methode auch für Führungslinien anwenden (empfohlen)?"
    Public txYes As String = "Ja"
    Public txNo As String = "Nein"
    Public txDynBlock As String = "Mit der Bearbeitung wird dieser dynamische Block in einen statischen Block konvertiert. Möchten Sie fortfahren?"
    Public txNotvalid As String = "Keine gültige Umgrenzung gefunden"
    ''' <summary>
    ''' GetEntity sets this as the reject message when a picked object is not an Entity.
    ''' </summary>
    Public txWrongObject As String = "Ungültiges Objekt"
    Public txNotBlock As String = "Das Objekt ist keine Blockreferenz"
    ''' <summary>
    ''' InsertBlock writes this after a line feed when db.Insert returns a null id, then returns
    ''' Nothing.
    ''' </summary>
    Public txErrorInsert As String = "Block Einfügen fehlgeschlagen"
    Public txNoBoundary As String = "Keine Umgrenzung gefunden.. "
    Public txSelectPoint As String = "Punkt wählen für Umgrenzung "
    Public txTemplateNotFound As String = "Vorlagedatei nicht gefunden"
    ''' <summary>
    ''' PFrieze passes this to GetEntity as the pick prompt.
    ''' </summary>
    Public txSelectObject As String = "Objekt wählen"
    Public txFreezeCurrent As String = "Kann aktuellen Layer nicht frieren!"
#End Region

End Module
