''' <summary>
''' Holds one telegram exchanged with the controller, along with its response text, error text and
''' whether a response is awaited.
''' </summary>
Friend Class NGTraceTelegramm
    Private _TelData() As Byte
    Friend Property Frame As NGTFrame
    Friend Property WaitResp As Boolean
    Friend Property Response As String
    Friend Property ErrorTxt As String
    Friend Property Lenght As Integer
    Friend Property Data As Byte()
    Friend Property Telegram As String
End Class
Public Class BufferConfig
    'Questa è la classe che contiene tutti i parametri di configurazione dei buffer
    'le configurazioni dei buffer possono essere importate(in questa versione). successivamente con una classe dedicata saranno recuperabili
    'dati e configurazione dalla PCD
    Private _BufferType As BufferTypes
    ''' <summary>
    ''' Read-only, with no setter; the value comes only from the constructor.
    ''' </summary>
    Friend ReadOnly Property Type As BufferTypes
        Get
            Return _BufferType
        End Get
    End Property
    'Parametri per la gestione dei Buffer
    Friend Property Title As String 'Titolo del Buffer visualizzato nei tab e nel testo di importazione
    Friend Property HeaderKey As String 'Codifica identificativa dell'Header visualizzata come ID nel forms di visualizzazione
    Friend Property HeaderType As Integer 'Tipo di Header; Se = 0 user non editabile
    Friend Property StartMedia As PCDMedia 'Inidirizzo di Partenza della memoria del buffer(Buffer Start Address)
    Friend Property BufferAddressInConfig As Boolean 'Usato su NG Trace quando il Buffer Start Address e' calcolato tramite routine
    Friend Property BufferDBSymbol As String 'Simbolo del DB utilizzato per I buffer(usato su NG Trace per l'asseganzione della routine di calcolo dell'indirizzo di inizio buffer, quando il Buffer Start Address e' calcolato tramite routine)
    Friend Property AddrRecordEnable As PCDMedia 'Indirizzo globale di abilitazione Registrazione Dati
    Friend Property AddrRecordCmd As PCDMedia 'Indirizzo del Comando di Start/Stop registrazione Dati
    Friend Property AddrClearCommand As PCDMedia 'Indirizzo del Comando di Clear Buffer
    Friend Property AddrSerialNumer As PCDMedia 'Indirizzo del Serial Number del Buffer
    Friend Property AddrNGTRCommand As PCDMedia 'Indirizzo dell'area di memoria utilizzata per lo scanbus
    Friend Property AddrEditDataReg As PCDMedia 'Indirizzo dell'area di memoria utilizzata per lo scanbus

    Friend Property DefinePositionManually As Integer 'Se = 0 il layout delle colonne viene riordinato in base al Layout automatico definito dall'header, 1=la posizione e' definita dall'utente
    Friend Property ReadIntervalMS As Integer 'Intervallo di lettura del buffer Dati, solo se collegato ad NGTA
    Friend Property MaxRows As Integer 'Maximum Number of Rows
    Friend Property MaxGraph As Integer 'Fisso a 20, visualizzare massimo 20 campioni; solo parametro memorizzato, la funzionalita' al momento non e' attiva
    Friend Property AutoExport As Integer 'Parametro fisso a 0; ==1 salva automaticamente su file; solo parametro memorizzato, la funzionalita' al momento non e' attiva
    Friend Property AutoConnect As Integer 'Parametro fisso a 0; ==1 si attiva automaticamente al lancio della ev_Screen; solo parametro memorizzato, la funzionalita' al momento non e' attiva
    Friend Property IndexFile As Integer 'Parametro fisso a 0; Mettere a 1 per importare buffer con numerazione dei campioni Giga

    Friend Property ImportFileVersion As Integer 'Versione delle importazione dei Buffer; Se < 3 : solo POUCODE ancora non previsto sulle nuove versioni (versione v=3 segnala che la nuova procedura di import e' attiva, v<3 la vecchia procedura di import)
    Friend Property ImportFileRawData As Integer 'Tipo di importazione raw==1 : che tratta i dati come semplici byte senza interpretazione attraverso l'header; normale ==0.

    'Parametri Utente (quando BufferType = ChangeHistoryRecorder)
    Friend Property RecordIntervalMS As Integer 'Intervallo di registrazione dati su buffer
    Friend Property RecordDelta As Integer 'Delta in gradi di rotazione(Degree of rotation) minimo per abilitare la registrazione (solo per POUCODE)
    Friend Property RecordMemory As BufferMedia 'Memoria Utilizzata per la registrazione dati
    Friend Property RecordLength As Integer 'Dimensione di ogni singolo record(Byte)
    Friend Property RecordNumber As Integer 'Numero di record che il buffer puo' memorizzare
    Friend Property Columns As List(Of BufferColumnConfig)

    ''' <summary>
    ''' Counts the columns drawn on either Y axis; columns with GraphAxis None are skipped. Example:
    ''' axes Y1, None, Y2 give 2. Columns must not be Nothing here, or the loop throws; the
    ''' constructor sets an empty list, which gives 0.
    ''' </summary>
    Friend ReadOnly Property GraphSeries As Integer
        Get
            Dim mVal As Integer = 0
            For Each iCol As BufferColumnConfig In Me.Columns
                If iCol.GraphAxis = GraphAxises.Y1 Or iCol.GraphAxis = GraphAxises.Y2 Then
                    mVal += 1
                End If
            Next
            Return mVal
        End Get
    End Property
    Friend Property GraphXLabel As String 'Le  configurazioni dell'interfaccia'assi e  livelli del grafico vengono memorizzate 
    Friend Property GraphXMax As Integer  'ma non sono utilizzate da essa, ma saranno passate come configurazione alla visualizzazione
    Friend Property GraphY1Label As String
    Friend Property GraphY1Min As Integer
    Friend Property GraphY1Max As Integer
    Friend Property GraphY2Label As String
    Friend Property GraphY2Min As Integer
    Friend Property GraphY2Max As Integer

    Friend Property Info As String

    ''' <summary>
    ''' NewType is passed ByRef but only read, so the caller's variable is never changed. This
    ''' constructor is the only place the buffer type is set, which keeps Type fixed for the
    ''' object's life.
    ''' </summary>
    Public Sub New(ByRef NewType As BufferTypes)
        _BufferType = NewType
        Me.ReadIntervalMS = 1000
        Me.MaxRows = 500
        Me.MaxGraph = 20
        Me.AutoExport = 0
        Me.AutoConnect = 0
        Me.IndexFile = 0
        ' Version 3 selects the newer import procedure; values below 3 fall back to the older one.
        Me.ImportFileVersion = 3
        Me.ImportFileRawData = 0
        ' With 1, the columns keep the positions the user gave them instead of being reordered by
        ' the header layout.
        Me.DefinePositionManually = 1

        Me.Title = ""
        Me.Info = ""
        Me.HeaderKey = ""
        Me.HeaderType = 0
        ' Only StartMedia and AddrEditDataReg get a PCDMedia here. The other address properties
        ' stay Nothing until they are assigned.
        Me.StartMedia = New PCDMedia
        Me.BufferAddressInConfig = False
        Me.BufferDBSymbol = ""
        Me.AddrEditDataReg = New PCDMedia
        Me.RecordIntervalMS = 1000
        Me.RecordDelta = 0
        Me.RecordMemory = BufferMedia.RAM_DB
        ' RecordLength is in bytes and RecordNumber is in records, so these defaults describe a
        ' buffer of 100 records of 3 bytes, or 300 bytes.
        Me.RecordLength = 3
        Me.RecordNumber = 100
        ' Starts as an empty list rather than Nothing, so GraphSeries can be read on a new object.
        Me.Columns = New List(Of BufferColumnConfig)

        Me.GraphXLabel = "X Axis Label"
        Me.GraphXMax = 100
        Me.GraphY1Label = "Y1 Axis Label"
        Me.GraphY1Min = 0
        Me.GraphY1Max = 100
        Me.GraphY2Label = "Y2 Axis Label"
        Me.GraphY2Min = 0
        Me.GraphY2Max = 100
    End Sub
End Class

Friend Class BufferColumnConfig
    Friend Property Index As Integer 'Indice della colonna all'interno del buffer
    Friend Property Name As String 'Nome della colonna
    Friend Property ElementPos As Integer 'Posizione della colonna all'interno del record, -1 = non definita, da assegnare in base all'ordine lineare di deinizione delle colonne
    Friend Property ValueSize As ValueSizes 'Dimensione che determina il numero di byte associati all'elemento
    Friend Property DataPos As Integer 'Offset del dato all'interno dell'area dati utilizzato per la memorizzazione su DB su PCD, !! non usato 30/12/2014
    Friend Property Symbol As String 'Simbolo che individua la posizione assoluta del'elemento all'interno della PCD
    Friend Property Delta As Integer 'Variazione minima per abilitare la registrazione del campione
    Friend Property DisplayFormat As DisplayFormat 'Formato di tipo numerico in cui viene visualizzato il dato
    ''' <summary>
    ''' True only for the eight ASCII0 to ASCII3 and Bytes0 to Bytes3 formats. Any format added to
    ''' that family must be listed here and in StringIndexNumber.
    ''' </summary>
    Friend ReadOnly Property IsStringIndexed As Boolean
        Get
            If Me.DisplayFormat = DisplayFormat.ASCII0 Or
                Me.DisplayFormat = DisplayFormat.ASCII1 Or
                Me.DisplayFormat = DisplayFormat.ASCII2 Or
                Me.DisplayFormat = DisplayFormat.ASCII3 Or
                Me.DisplayFormat = DisplayFormat.Bytes0 Or
                Me.DisplayFormat = DisplayFormat.Bytes1 Or
                Me.DisplayFormat = DisplayFormat.Bytes2 Or
                Me.DisplayFormat = DisplayFormat.Bytes3 Then
                Return True
            Else
                Return False
            End If
        End Get
    End Property
    Friend Property DisplayTextList As Dictionary(Of Integer, String) 'Lista degli elemnti di testo visualizzati invece dei valori" numerici ed associati ad essi
    Friend Property DisplayTextListMin As Integer 'Valore numerico minimo, i valori della displaytext list verranno assegnati tramite incremento ad esso. !!parametro non utilizzato 3/1/2015
    Friend Property DisplayTextListMax As Integer 'valore numerico massimo, elemento della lista non definito il primo disponibile nella Tesxt list fino a questo valore, !!parametro non utilizzato 3/1/2015
    Friend Property DisplayColWith As Integer 'Larghezza della colonna, proprieta' dell'interfaccia grafica
    Friend Property GraphAxis As GraphAxises 'Asse dove verra' visualizzato il dato grafico (None - Y1 - Y2)
    Friend Property ImageRole As ImageRoles
    ''' <summary>
    ''' Maps the digit suffix of the ASCII and Bytes formats to 0 to 3. Every other format also
    ''' returns 0, the same as ASCII0 or Bytes0, so check IsStringIndexed before trusting this
    ''' value.
    ''' </summary>
    Friend ReadOnly Property StringIndexNumber As Integer
        Get
            Select Case Me.DisplayFormat
                Case DisplayFormat.ASCII0, DisplayFormat.Bytes0
                    Return 0
                Case DisplayFormat.ASCII1, DisplayFormat.Bytes1
                    Return 1
                Case DisplayFormat.ASCII2, DisplayFormat.Bytes2
                    Return 2
                Case DisplayFormat.ASCII3, DisplayFormat.Bytes3
                    Return 3
                Case Else
                    Return 0
            End Select
        End Get
    End Property

    ''' <summary>
    ''' The index is the only value the caller supplies. Every other field gets a default, so a new
    ''' column has a DWord value shown as Dec_0 and is not plotted.
    ''' </summary>
    Public Sub New(iIndex As Integer)
        Me.Index = iIndex
        Me.Name = ""
        ' A value of -1 means the position is not defined yet and is taken from the order in which
        ' the columns are defined.
        Me.ElementPos = -1
        Me.ValueSize = ValueSizes.DWord
        Me.DataPos = 0
        Me.Symbol = ""
        Me.Delta = 0
        Me.DisplayFormat = DisplayFormat.Dec_0
        ' Starts empty rather than Nothing, so entries can be added without a null check.
        Me.DisplayTextList = New Dictionary(Of Integer, String)
        Me.DisplayTextListMin = 0
        Me.DisplayTextListMax = 255
        Me.DisplayColWith = 100
        Me.GraphAxis = GraphAxises.None
        Me.ImageRole = ImageRoles.None
    End Sub
End Class
