Imports Betting_Assistant.BetfairGlobals
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports Newtonsoft.Json
Imports Betting_Assistant.LanguageHelper
Imports System.Data
Imports System.Web
Imports System.IO.Compression
Imports JsonCPP


Imports ICSharpCode.SharpZipLib.Zip



Imports System.Web.Script.Serialization


Imports System.Windows.Forms.VisualStyles.VisualStyleElement


Imports Betting_Assistant.MailNotification
Imports Betting_Assistant.BetManager
Imports Betting_Assistant.BfTrader
Imports WK.Libraries.BetfairNGv601.Model
Imports System.Web.WebSockets
Imports System.Net.Sockets
Imports System.Threading
Imports Unosquare
Imports System.Collections.Concurrent
Imports WK.Libraries.BetfairNGv601


Imports Betting_Assistant.IRCamera
Imports Shrinerain.Utils
Imports TimeZoneConverter




Partial Public Class betfairTabPage
    Inherits TabPage


    







End Class
