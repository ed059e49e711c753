''' <summary>
''' Holds program-wide settings and state as module fields; the initial values act as defaults until
''' read_ini replaces those found in Nicoj2Plus.ini.
''' </summary>
Module モジュール_共通変数
    Public version As String = "Nicoj2Plus 1.12"
    Public Nicoj2plus_started As Integer = 0
    Public max_DataGridView1_row As Integer = 100
    Public max_1message_length As Integer = 300
    ''' <summary>
    ''' A value of 0, from an ini value that Val reads as 0, is turned back into 3 by set_parameter.
    ''' </summary>
    Public allow_br As Integer = 3
    Public colormessage_2ch As Integer = 0
    ''' <summary>
    ''' A colorset key in the ini replaces this array, resized to its item count.
    ''' </summary>
    Public colorset() As String = New String() {"pink", "orange", "yellow", "green", "cyan", "purple", "red2", "pink2", "orange2", "green2", "cyan2", "blue2", "purple2"}
    Public allcolorstr As String _
        = "white:red:pink:orange:yellow:green:cyan:blue:purple:black:white2:niconicowhite:red2:truered:pink2:orange2:passionorange:yellow2:madyellow:green2:elementalgreen:cyan2:blue2:marineblue:purple2:nobleviolet:black2"

    Public margin1 As Integer = 0
    Public margin2 As Integer = 0
    Public show_test As Integer = 1
    Public filepath As String = ""
    Public txtfilefullpath As String = ""
    Public jklfilefullpath As String = ""
    Public mtime_start As Integer = 0
    Public mtime_end As Integer = 2147400000
    Public IEappl As Object
    Public IEappl_on As Integer = 0
    Public webuse As Integer
    Public webusetime As DateTime
    Public n2shift_text As String = ""
    Public n2shift_s As Integer = 0
    Public n2shift_str As String = ""
    Public form2_browser_on As Integer = 1
    ''' <summary>
    ''' Each bookmark field takes the text before the first comma of the matching bookmarkN key.
    ''' </summary>
    Public bookmark1 As String = ""
    Public bookmark2 As String = ""
    Public bookmark3 As String = ""
    Public bookmark4 As String = ""
    Public bookmark5 As String = ""
    Public bookmark6 As String = ""
End Module
