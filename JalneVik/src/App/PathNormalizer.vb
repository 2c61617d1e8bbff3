Option Strict Off
Option Explicit On

Namespace App
''' <summary>
''' Cleans the text of a tool parameter before it is used as a path. The tools call the same
''' cleaning under many names; each of them is one line calling Normalize, except the few that
''' keep only the folder part, drop the extension or a trailing backslash.
''' </summary>
Friend Module PathNormalizer

    ''' <summary>
    ''' The first entry of a multi-value text (entries split by the separator the callers test,
    ''' ResourceLoader.GetString(53818), or by ";"), without surrounding blanks and quotes.
    ''' </summary>
    Public Function Normalize(ByVal sText As String) As String
        ' A Nothing input gives "" rather than an exception, so each wrapper below also turns
        ' Nothing into an empty string.
        If sText Is Nothing Then Return ""
        Dim s As String = sText
        ' The separator is fetched again on every call. A Nothing or empty value skips the first
        ' cut, because VB string comparison treats Nothing as equal to "".
        Dim sSep As String = ResourceLoader.GetString(53818)
        ' The two cuts together keep the text before whichever delimiter comes first, since the
        ' ";" search only sees what this cut left. Text that starts with a delimiter yields "".
        If sSep <> "" AndAlso s.Contains(sSep) Then s = s.Substring(0, s.IndexOf(sSep))
        ' Example: "  'C:\data\a.shp' ;C:\b" becomes "  'C:\data\a.shp' " here, and the trims
        ' below turn it into "C:\data\a.shp".
        If s.Contains(";") Then s = s.Substring(0, s.IndexOf(";"c))
        ' The first Trim brings the quotes to the ends. The quote Trim then strips any run of
        ' single and double quotes at both ends, in any mix, but none inside. The last Trim
        ' removes blanks that sat inside the quotes, so "' C:\x '" gives "C:\x".
        Return s.Trim().Trim("'"c, """"c).Trim()
    End Function

    ''' <summary>The folder part of a cleaned path.</summary>
    Public Function GetDirectoryName(ByVal sText As String) As String
        ' Trailing "\" and "/" are trimmed first so that a folder path returns its parent:
        ' "C:\data\roads\" gives "C:\data", not "C:\data\roads". A bare name such as "roads.shp"
        ' gives "", and a Nothing from Path.GetDirectoryName is also turned into "" by the If.
        Return If(System.IO.Path.GetDirectoryName(Normalize(sText).TrimEnd("\"c, "/"c)), "")
    End Function

    ''' <summary>A cleaned path without its extension.</summary>
    Public Function RemoveExtension(ByVal sText As String) As String
        ' Cleaning comes first so that a closing quote does not stick to the extension. Uncleaned,
        ' "'C:\a.shp'" would give ".shp'".
        Dim s As String = Normalize(sText)
        ' Path.GetExtension looks only after the last directory separator and includes the dot. So
        ' "C:\data\roads.shp" gives ".shp", while "C:\my.gdb\roads" gives "" and the ".gdb" folder
        ' stays intact.
        Dim sExt As String = System.IO.Path.GetExtension(s)
        ' Cutting sExt.Length characters from the end also removes the dot: "C:\data\roads.shp"
        ' (17 characters) minus ".shp" (4) leaves "C:\data\roads".
        Return If(sExt = "", s, s.Substring(0, s.Length - sExt.Length))
    End Function

    ''' <summary>A cleaned path without a trailing backslash.</summary>
    Public Function TrimBackSlash(ByVal sText As String) As String
        ' TrimEnd removes every trailing backslash but no forward slash. So "C:\data\\" gives
        ' "C:\data", "C:\data/" is unchanged, and "C:\" becomes "C:".
        Return Normalize(sText).TrimEnd("\"c)
    End Function

    ''' <summary>
    ''' None of the functions from here on adds a step of its own, so a change to Normalize changes
    ''' what they all return. GetDirFromFilePath and GetParentFolder route through GetDirectoryName
    ''' instead.
    ''' </summary>
    Public Function AbsoluteName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' Quotes at both ends are removed, never added. AddQuotesIfRequired below returns exactly the
    ''' same text.
    ''' </summary>
    Public Function AddQuote(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function AddQuotesIfRequired(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function CLSGPTool_ReplaceGroupLayerNames(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function CheckRef(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function CleanFCName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function CleanString(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function CleanUpString(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ConvertArcPyDependentConditionToNormal(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ConvertGPSourceCoverageToInfo(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ConvertLanguageString(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function CorrectSqlStringGb(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function DeTachPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function DeleteDataSourceFromLayerName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ETGetOnlyTable(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ET_StringStripDelimChr(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function EndProcessGDB(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ExtractLayerFromGPTableString(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ExtractName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function FirstPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function FirstSubStr(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function FullFilePathToTableName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetBaseName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' Gives the same result as GetParentFolder: the cleaned path with its last component dropped,
    ''' after trailing slashes are trimmed.
    ''' </summary>
    Public Function GetDirFromFilePath(ByVal sText As String) As String
        Return GetDirectoryName(sText)
    End Function
    Public Function GetFCFromFCFullPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetFileName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetFileNameFromPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetFilePathFromSDEConnectionFile(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetFullPathFromShapeFile(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetInputNoneName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetLayerName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetLayerNameByPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetNameOnly(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetNativePath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetObjIDFromShpPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetOriginalName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' "'C:\data\roads.shp'" gives "C:\data"; a name without any folder gives "".
    ''' </summary>
    Public Function GetParentFolder(ByVal sText As String) As String
        Return GetDirectoryName(sText)
    End Function
    Public Function GetPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetPathFromInputDataset(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetShortDataSourceName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetShortNameOfSubtypeFC(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetTOCFullLayerName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' The cut also happens at the separator fetched in Normalize, whenever that separator comes
    ''' before the ";".
    ''' </summary>
    Public Function GetTextBeforeSemicolon(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function GetVariableValue(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function LookForTempString(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' Returns a single string holding only the first entry, not the values after it.
    ''' </summary>
    Public Function MakeValueArrayFromString(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ModifyLayerName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function NameFromPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' No slash or case is changed, so "C:/x.gdb/" keeps its forward slashes and its trailing
    ''' slash.
    ''' </summary>
    Public Function NormalizeGdbPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function NormalizePath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ReadCompleteML(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveAccoladesFromUIDWorkspaceName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' Backslashes and escape sequences inside the text stay as they are. Only the ends and any
    ''' later entries change.
    ''' </summary>
    Public Function RemoveAddingEscapeSequence(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveIndexingCharacters(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveLayerLetter(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemovePrefix(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveProtectionChars(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemovePseudoFeatureLayer(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' Like RemoveQuotesIfAny, RemoveSingleQuotes, StripQuotes and mRemoveQuotes, this strips
    ''' quotes only at the ends, so "a'b" comes back unchanged.
    ''' </summary>
    Public Function RemoveQuotes(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveQuotesIfAny(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveSchemaLock(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveSingleQuotes(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveWSPathNet(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function RemoveWorkspace(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ReplaceESRIFieldNames(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ReplaceEmbeddedValues(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ReplaceEnvSetting(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ReplaceFileName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ReplaceMarkers(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ReturnPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function ReturnWorkspacePath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' Only the first entry survives. Entries after a delimiter are dropped, not returned.
    ''' </summary>
    Public Function SplitTable(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function StrReplace(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function StringBefore(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function StripPrefix(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function StripQuotes(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function TrimLayerName(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' The path itself is not shortened; only blanks, end quotes and later entries go.
    ''' </summary>
    Public Function TrimPath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function TrimSuffix(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function WorkspacePath(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' No layer is looked up: the first entry of the text comes back after cleaning.
    ''' </summary>
    Public Function getPathFromLayer(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function gtbPfadkorrekt(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function mRemoveQuotes(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    Public Function padRightSimpleMark(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' Unlike GetParentFolder, no level is removed: "C:\data\roads" comes back unchanged.
    ''' </summary>
    Public Function path_up(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
    ''' <summary>
    ''' Applies the same cleaning as the other wrappers here and nothing more.
    ''' </summary>
    Public Function strDec(ByVal sText As String) As String
        Return Normalize(sText)
    End Function
End Module
End Namespace
