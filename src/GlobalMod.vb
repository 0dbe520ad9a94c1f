Imports System.Windows.Forms
Imports ESRI.ArcGIS.Carto
Imports ESRI.ArcGIS.CartoUI
Imports ESRI.ArcGIS.Framework
Imports ESRI.ArcGIS.Geodatabase
Imports stdole

''' <summary>
''' Members are shared by every command and form in the add-in and keep whatever the last tool
''' assigned.
''' </summary>
Module GlobalMod

    Friend subGrp As String = Nothing
    Friend SAName As String = Nothing
    Friend SAFCName As String = Nothing

    '*******************************************************
    '
    ' this module is NOT exposed using COM and provides variables and functions
    ' that are global to the DLL
    '

    'global variables 
    '=============================================================================
    ' 
    Friend pSVMap As IMap
    Friend pGDBWorkspace As IFeatureWorkspace
    Friend HomeDir As String
    Friend m_application As IApplication

    'variables for the text frames
    Friend vtText As String 'tab delineated text string
    ''' <summary>
    ''' All three names are typed IElement, not only the last.
    ''' </summary>
    Friend pTVTElement, pTSGElement, pLegendElement As IElement

    'Data Graph elements
    Friend pDGElement As IDataGraphTElement
    Friend Hillshade As String

    ''' <summary>
    ''' Both names are typed String.
    ''' </summary>
    Friend resGDBName, scratchgdb As String

End Module
