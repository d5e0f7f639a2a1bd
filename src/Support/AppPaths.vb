' Holds module-level path values: a base path from Helpers.GetBasePath, and two application-data
' paths. Each of those is an array of the roaming ApplicationData folder plus a name joined from
' the Constants folder names, then combined into one path. Nested types hold two blank labels,
' fixed file and folder names, and an update-information record.
Imports System.IO

Namespace Support
    Friend Module AppPaths
        Friend _basePath As String = Helpers.GetBasePath()
        Friend _basePaths As String() = {Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Constants._companyFolder & "" & Constants._productFolder & "" & Constants._updateFolder}
        ''' <summary>
        ''' Module fields initialize in declaration order, so _basePaths is filled before
        ''' Path.Combine joins its elements with the directory separator; _appDataPathsJoined relies
        ''' on the same order.
        ''' </summary>
        Friend _basePathsJoined As String = Path.Combine(_basePaths)
        Friend _appDataPaths As String() = {Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), Constants._companyFolder & "" & Constants._productFolder & "" & Constants._updateFolder & ""}
        Friend _appDataPathsJoined As String = Path.Combine(_appDataPaths)

        Friend Class Labels
            Public Shared _labelOne As String = ""
            Public Shared _labelTwo As String = ""
        End Class

        Friend Class Constants
            Public Shared ReadOnly _companyFolder As String = "App"
            Public Shared ReadOnly _productFolder As String = "App"
            Public Shared ReadOnly _releaseTag As String
            Public Shared ReadOnly _channelName As String
            Public Shared ReadOnly _buildDate As DateTime
            Public Shared ReadOnly _updateFolder As String = "Update"
            Public Shared ReadOnly _manifestFile As String = "manifest.txt"
            Public Shared ReadOnly _settingsFile As String
        End Class

        Friend Structure UpdateInfo
            Friend _title As String
            Friend _description As String
            Friend _isMandatory As Boolean
            Friend _isPrerelease As Boolean
            Friend _changelogUrl As String
        End Structure
    End Module
End Namespace
