' Wraps two Baidu Map web services, place suggestions and transit route planning, and turns their
' JSON replies into typed objects. Each public function follows the same steps. It builds a query
' URL with UTF-8 URL-encoded text, downloads the reply with a WebClient, and deserializes it with
' DataContractJsonSerializer into the nested classes declared next to it. The functions keep no
' state between calls. Network or parse failures are not caught and reach the caller as
' exceptions.
Imports System.Net
Imports System.Runtime.Serialization.Json
Imports System.ServiceModel.Web
Imports System.Text
Imports System.IO
Imports System.Web


Public Class BaiduMapAPI

#Region "Place Suggestion API - 搜索建议API"
    Public Class PlaceSuggestion
        Public Class Suggestion
            Public Property name As String
            Public Property city As String
            Public Property district As String
            Public Property business As String
            Public Property cityid As String
        End Class

        ''' <summary>
        ''' DataContractJsonSerializer matches JSON keys to these property names exactly, so their
        ''' lowercase spelling must match the service's keys. Keys missing from the reply leave the
        ''' property Nothing or zero.
        ''' </summary>
        Public Class SuggestionResults
            Public Property status As Byte
            Public Property message As String
            Public Property result As IList(Of Suggestion)
        End Class

        ''' <summary>
        ''' Each argument is encoded as UTF-8 before it goes into the query. For example, "a b"
        ''' becomes "a+b", and each Chinese character becomes three %XX bytes. APIKey is appended
        ''' without encoding.
        ''' </summary>
        Public Function GetSuggestion(ByVal APIKey As String, ByVal textName As String, ByVal textCity As String) As SuggestionResults

            '生成URL
            Dim strURL As String = "http://api.map.baidu.com/place/v2/suggestion?query=" & Web.HttpUtility.UrlEncode(textName, System.Text.Encoding.GetEncoding("UTF-8")) & "&region=" & Web.HttpUtility.UrlEncode(textCity, System.Text.Encoding.GetEncoding("UTF-8")) & "&output=json&ak=" & APIKey

            '下载JSON
            Dim strJSON As String
            ' Setting Encoding to UTF8 makes DownloadString decode the reply bytes as UTF-8. A
            ' failed request throws WebException out of this function.
            Using wc As New Net.WebClient()
                wc.Encoding = System.Text.Encoding.UTF8
                strJSON = wc.DownloadString(strURL)
            End Using

            '转换成对象
            Dim ser As New DataContractJsonSerializer(GetType(SuggestionResults))
            Dim retObj As SuggestionResults
            ' ReadObject only accepts a stream, so the downloaded string is converted back to
            ' UTF-8 bytes and wrapped in a MemoryStream.
            Using ms As New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(strJSON))
                retObj = CType(ser.ReadObject(ms), SuggestionResults)
            End Using

            ' The result may hold Nothing in result or message if the reply lacked those keys, so
            ' callers should check before using them.
            Return retObj

        End Function
    End Class
#End Region

#Region "Direction API - 驾车公交步行路线规划HTTP接口"
    Public Class Direction

        ''' <summary>
        ''' Single keeps about seven significant digits, so a coordinate like 116.404269 is stored
        ''' only to about four decimal places.
        ''' </summary>
        Public Class Location '百度地图坐标
            Public Property lng As Single
            Public Property lat As Single
        End Class

        Public Class _vehicle
            Public Property end_name As String
            Public Property end_time As String
            Public Property end_uid As String
            Public Property name As String
            Public Property start_name As String
            Public Property start_time As String
            Public Property start_uid As String
            Public Property stop_num As Byte
            Public Property total_price As Byte
            Public Property type As Byte
            Public Property uid As String
            Public Property zone_price As Byte
        End Class

        Public Class _steps
            Public Property distance As Integer '步行距离，单位米
            Public Property duration As Integer '步行时间，单位秒
            ''' <summary>
            ''' The path stays a raw string such as "116.40,39.91;116.41,39.92". Splitting it on ';'
            ''' and then ',' gives the lng,lat points.
            ''' </summary>
            Public Property path As String '线路 以;拼接，是格式既"lng,lat"字符串地图百度坐标
            Public Property type As Byte 'Step类型,3: 步行 4: 公交 5: 地铁
            Public Property vehicle As _vehicle '交通工具
            Public Property stepOriginLocation As Location '此段路线的起点坐标
            Public Property stepDestinationLocation As Location '此段路线的终点坐标
            Public Property stepInstruction As String '导航提示内容
        End Class

        Public Class _scheme
            Public Property distance As Integer '总距离，单位米
            Public Property duration As Integer '总时间，单位秒
            ''' <summary>
            ''' This maps a JSON array of arrays. Each inner array is deserialized into its own list
            ''' of _steps.
            ''' </summary>
            Public Property steps As IList(Of IList(Of _steps))
            Public Property originLocation As Location ' 本路线起点坐标
            Public Property destinationLocation As Location ' 本路线终点坐标
        End Class

        Public Class _routes
            Public Property scheme As IList(Of _scheme)
        End Class

        Public Class _origin
            Public Property originPt As Location
        End Class

        Public Class _destination
            Public Property destinationPt As Location
        End Class

        Public Class _result
            Public Property routes As IList(Of _routes)
            Public Property origin As _origin
            Public Property destination As _destination
        End Class

        ''' <summary>
        ''' This is the root type handed to ReadObject in GetDirection. Its status, message and
        ''' result mirror the reply's top-level keys.
        ''' </summary>
        Public Class DirectionResults '南北为纬度，东西为经度
            Public Property status As Byte
            Public Property message As String
            Public Property result As _result
        End Class

        ''' <summary>
        ''' The URL fixes mode=transit, so this function only asks for public-transport routes.
        ''' origin, destination and region are each URL-encoded as UTF-8, the same way GetSuggestion
        ''' encodes its arguments.
        ''' </summary>
        Public Function GetDirection(ByVal APIKey As String, ByVal textFrom As String, ByVal textTo As String, ByVal textCity As String) As DirectionResults

            '生成URL
            Dim strURL As String = "http://api.map.baidu.com/direction/v1?mode=transit&" &
                                   "origin=" & Web.HttpUtility.UrlEncode(textFrom, System.Text.Encoding.GetEncoding("UTF-8")) &
                                   "&destination=" & Web.HttpUtility.UrlEncode(textTo, System.Text.Encoding.GetEncoding("UTF-8")) &
                                   "&region=" & Web.HttpUtility.UrlEncode(textCity, System.Text.Encoding.GetEncoding("UTF-8")) &
                                   "&output=json&ak=" & APIKey

            '下载JSON
            Dim strJSON As String
            ' This download step works the same way as in GetSuggestion: the reply is decoded as
            ' UTF-8, and a network failure propagates to the caller.
            Using wc As New Net.WebClient()
                wc.Encoding = System.Text.Encoding.UTF8
                strJSON = wc.DownloadString(strURL)
            End Using

            '转换成对象
            Dim ser As New DataContractJsonSerializer(GetType(DirectionResults))
            Dim retObj As DirectionResults
            Using ms As New IO.MemoryStream(System.Text.Encoding.UTF8.GetBytes(strJSON))
                ' If the reply does not fit DirectionResults, for example a numeric value too
                ' large for a Byte property, deserialization throws rather than returning a
                ' partial object.
                retObj = CType(ser.ReadObject(ms), DirectionResults)
            End Using

            Return retObj

        End Function

    End Class
#End Region

End Class
