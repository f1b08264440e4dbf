''' <summary>
''' Builds per-user storage paths under the roaming application data folder, nested by company name
''' and then product name, with " 64bits" removed from the product name so that both builds share
''' one config and log folder. Remote device favorites and maps sit directly under the company
''' folder instead. The fields initialize top to bottom, and each path depends on one declared above
''' it.
''' </summary>
Module GlobalDefinition
    Public Const CONFIG_FILE_NAME As String = "Config.ini"
    Public Const LOG_FILE_NAME As String = "Log.txt"
    Public COMPANY_PATH As String = IO.Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Application.CompanyName)
    Public PRODUCT_PATH As String = IO.Path.Combine(COMPANY_PATH, Application.ProductName.Replace(" 64bits", ""))
    Public CONFIG_FILE_PATH As String = IO.Path.Combine(PRODUCT_PATH, CONFIG_FILE_NAME)
    Public LOG_FILE_PATH As String = IO.Path.Combine(PRODUCT_PATH, LOG_FILE_NAME)
    Public Const REMOTE_DEVICE_FOLDER_NAME As String = "RemoteDevice"
    Public REMOTE_DEVICE_PATH As String = IO.Path.Combine(COMPANY_PATH, REMOTE_DEVICE_FOLDER_NAME)
    Public Const REMOTE_DEVICE_FAVORITES_FOLDER_NAME As String = "Favorites"
    Public REMOTE_DEVICE_FAVOURITES_PATH As String = IO.Path.Combine(REMOTE_DEVICE_PATH, REMOTE_DEVICE_FAVORITES_FOLDER_NAME)
    Public Const MAP_FOLDER_NAME As String = "Map"
    Public MAP_PATH As String = IO.Path.Combine(COMPANY_PATH, MAP_FOLDER_NAME)
    Public Const GPS_PRECISION As Double = 3
    Public Const NONE_MAP_ID As String = "*"

End Module
