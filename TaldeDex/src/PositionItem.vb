' Holds one requested position metric for a symbol, instrument, account and RTD topic, and takes a
' snapshot of that metric's value when it is built. The constructor stores the keys and then calls
' FindData. FindData walks cPositionMap, which is keyed by symbol and instrument, down to a
' per-account PositionData. It then picks one field by metric name. PositionServer.ConnectData
' builds these items and returns objData to Excel, and RefreshData later reads objData back for
' each pending topic.
Imports System.Runtime.InteropServices
<Guid("B50E767A-8F9B-4B10-A19E-DE2A0A76A9F6"), _
 ProgId("TaldeDex.PositionItem")> _
Public Class PositionItem
    ' Default UDF for accessing positions
    Private m_strSymbol As String
    Private m_strInst As String
    Private m_strAccount As String
    Private m_strType As String  ' Bot,Sld,RealizedPL,...
    Private m_nTopicID As Integer
    ''' <summary>
    ''' The New Object here is replaced in the constructor, so objData ends up Nothing whenever
    ''' FindData finds no data.
    ''' </summary>
    Private m_objData As New Object

    Public Sub New(ByVal strSymbol As String, ByVal strInst As String, ByVal strAccount As String, ByVal strType As String, ByVal nID As Integer)
        m_strSymbol = strSymbol
        m_strInst = strInst
        m_strType = strType
        m_nTopicID = nID
        m_strAccount = strAccount
        ' The value is looked up only once, after the key fields are set. Changing the key
        ' properties later does not refresh objData; only assigning objData changes what Excel is
        ' sent.
        m_objData = FindData(strSymbol, strInst, strAccount, strType)
    End Sub
    Public Property strSymbol() As String
        Get
            Return m_strSymbol
        End Get
        Set(ByVal Value As String)
            m_strSymbol = Value
        End Set
    End Property
    Public Property strInst() As String
        Get
            Return m_strInst
        End Get
        Set(ByVal Value As String)
            m_strInst = Value
        End Set
    End Property
    Public Property strAccount() As String
        Get
            Return m_strAccount
        End Get
        Set(ByVal Value As String)
            m_strAccount = Value
        End Set
    End Property
    Public Property strType() As String
        Get
            Return m_strType
        End Get
        Set(ByVal Value As String)
            m_strType = Value
        End Set
    End Property
    Public Property nTopicID() As Integer
        Get
            Return m_nTopicID
        End Get
        Set(ByVal Value As Integer)
            m_nTopicID = Value
        End Set
    End Property

    Public Property objData() As Object
        Get
            Return m_objData
        End Get
        Set(ByVal Value As Object)
            m_objData = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing when either lookup misses or strType matches no case, because the function
    ''' then ends without a Return.
    ''' </summary>
    Public Function FindData(ByVal strSymbol As String, ByVal strInst As String, ByVal strAccount As String, ByVal strType As String) As Object

        Dim objTemp As PositionData
        Dim objAcct As Collection
        ' The first key is symbol and instrument joined by an underscore, the same key ConnectData
        ' builds: symbol "IBM" with instrument "O" gives "IBM_O".
        If Lookup(cPositionMap, strSymbol + "_" + strInst, objAcct) Then
            ' The inner Collection is keyed by account. ConnectData upper-cases the account before
            ' building an item, so an item built there looks up the upper-case key.
            If Lookup(objAcct, strAccount, objTemp) Then
                ' Metric names must match these literals exactly as the requesting cell spells
                ' them, for example "nPos" or "fUnreal".
                Select Case strType
                    Case "strSymbol"
                        Return objTemp.strSymbol
                    Case "strAcct"
                        Return objTemp.strAcct
                    Case "fDollarsBot"
                        Return objTemp.fDollarsBot
                    Case "fDollarsSld"
                        Return objTemp.fDollarsSld
                    Case "fDollarsSldLong"
                        Return objTemp.fDollarsSldLong
                    Case "fDollarsSldShort"
                        Return objTemp.fDollarsSldShort
                    Case "fReal"
                        Return objTemp.fReal
                    Case "nOpeningPosition"
                        Return objTemp.nOpeningPosition
                    Case "nQtyBot"
                        Return objTemp.nQtyBot
                    Case "nQtySld"
                        Return objTemp.nQtySld
                    Case "nQtySldLong"
                        Return objTemp.nQtySldLong
                    Case "nQtySldShort"
                        Return objTemp.nQtySldShort
                    Case "nSharesSldLong"
                        Return objTemp.nSharesSldLong
                    Case "nSharesSldShort"
                        Return objTemp.nSharesSldShort
                    'CALCULATED metric
                    Case "nPos"
                        Return objTemp.nPos
                    Case "nTrds"
                        Return objTemp.nTrds
                    Case "fUnreal"
                        Return objTemp.fUnreal
                    Case "fDollarsTotalPL"
                        Return objTemp.fDollarsTotalPL
                    'NEEDING quote update
                    Case "fLastPrice"
                        Return objTemp.fLastPrice
                    Case "fClosePrice"
                        Return objTemp.fClosePrice
                    Case "fChange"
                        Return objTemp.fChange
                    Case "fPosAvgPrc"
                        Return objTemp.fPosAvgPrc
                    Case "fOPP"
                        Return objTemp.fOPP
                    Case "fCurNetLiq"
                        Return objTemp.fCurNetLiq

                End Select
            End If
        End If
    End Function
End Class
