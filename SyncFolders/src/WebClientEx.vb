''' <summary>
''' Extends WebClient so each request it builds gets the timeout held in TimeOutForWebRequest, in
''' milliseconds, defaulting to 100000, which is 100 seconds.
''' </summary>
Public Class WebClientEx
    Inherits Net.WebClient

    Const DEAULT_TIME_OUT As Integer = 100000
    Dim mTimeOutForWebRequest As Integer = DEAULT_TIME_OUT

    Public Property TimeOutForWebRequest() As Integer
        Get
            Return mTimeOutForWebRequest
        End Get
        Set(ByVal value As Integer)
            mTimeOutForWebRequest = value
        End Set
    End Property

    Protected Overrides Function GetWebRequest(ByVal address As Uri) As Net.WebRequest
        Dim req As Net.WebRequest = MyBase.GetWebRequest(address)
        ' This is read as each request is created, so a changed property affects only later
        ' requests.
        req.Timeout = mTimeOutForWebRequest
        Return req
    End Function


End Class
