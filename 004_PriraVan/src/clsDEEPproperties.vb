''' <summary>
''' Collects the settings for one encode job as properties over private fields; each starts empty
''' and reads back exactly as set. OpimisedDATARATE is the exception: its String property wraps a
''' Boolean field, so the value is converted on every read and write.
''' </summary>
Public Class clsDEEPproperties

    Private _INPUTFILENAME As String = ""
    Private _INPUTPATH As String = ""
    Private _OUTPUTFILENAME As String = ""
    Private _OUTPUTPATH As String = ""
    Private _TEMPPATH As String = ""
    Private _ENCODEFORMAT As String = ""
    Private _FRAMERATE As String = ""
    Private _ENDTIME As String = ""
    Private _DRCPROFILE As String = ""
    Private _Channels As String = ""
    Private _DIALNORM As String = ""
    ''' <summary>
    ''' Stored as Boolean although its property exposes String. It starts False, so reading the
    ''' property before any set gives "False".
    ''' </summary>
    Private _OpimisedDATARATE As Boolean = False
    Private _DATARATE As String = ""
    Private _PREPEND As String = ""

    ''' <summary>
    ''' Path and file name are kept in separate properties and nothing here joins them, so a caller
    ''' has to combine them, e.g. with Path.Combine.
    ''' </summary>
    Public Property INPUTFILENAME As String
        Get
            Return _INPUTFILENAME
        End Get
        Set(value As String)
            _INPUTFILENAME = value
        End Set
    End Property
    Public Property INPUTPATH As String
        Get
            Return _INPUTPATH
        End Get
        Set(value As String)
            _INPUTPATH = value
        End Set
    End Property
    Public Property OUTPUTFILENAME As String
        Get
            Return _OUTPUTFILENAME
        End Get
        Set(value As String)
            _OUTPUTFILENAME = value
        End Set
    End Property
    Public Property OUTPUTPATH As String
        Get
            Return _OUTPUTPATH
        End Get
        Set(value As String)
            _OUTPUTPATH = value
        End Set
    End Property
    Public Property TEMPPATH As String
        Get
            Return _TEMPPATH
        End Get
        Set(value As String)
            _TEMPPATH = value
        End Set
    End Property
    Public Property ENCODEFORMAT As String
        Get
            Return _ENCODEFORMAT
        End Get
        Set(value As String)
            _ENCODEFORMAT = value
        End Set
    End Property
    Public Property FRAMERATE As String
        Get
            Return _FRAMERATE
        End Get
        Set(value As String)
            _FRAMERATE = value
        End Set
    End Property
    Public Property ENDTIME As String
        Get
            Return _ENDTIME
        End Get
        Set(value As String)
            _ENDTIME = value
        End Set
    End Property
    Public Property DRCPROFILE As String
        Get
            Return _DRCPROFILE
        End Get
        Set(value As String)
            _DRCPROFILE = value
        End Set
    End Property
    Public Property Channels As String
        Get
            Return _Channels
        End Get
        Set(value As String)
            _Channels = value
        End Set
    End Property
    Public Property DIALNORM As String
        Get
            Return _DIALNORM
        End Get
        Set(value As String)
            _DIALNORM = value
        End Set
    End Property
    ''' <summary>
    ''' Typed String over a Boolean field, so Visual Basic's implicit conversion is applied in both
    ''' directions.
    ''' </summary>
    Public Property OpimisedDATARATE As String
        Get
            ' On read the Boolean becomes the text "True" or "False".
            Return _OpimisedDATARATE
        End Get
        Set(value As String)
            ' On write the text is converted to Boolean. "True" and "False" work in any letter
            ' case, and numeric text gives False for "0" and True for any other number. Text such
            ' as "" or "yes" throws InvalidCastException back to the caller.
            _OpimisedDATARATE = value
        End Set
    End Property
    Public Property DATARATE As String
        Get
            Return _DATARATE
        End Get
        Set(value As String)
            _DATARATE = value
        End Set
    End Property
    Public Property PREPEND As String
        Get
            Return _PREPEND
        End Get
        Set(value As String)
            _PREPEND = value
        End Set
    End Property
End Class
