' Holds descriptive data for one selection as text. ISelectionMetaData defines the fields and
' SelectionMetaData implements them as plain auto-properties for COM clients. Every field is a
' String, including numeric-looking ones such as daysSinceLastRun and officialRating, so callers
' parse them as needed. IBetfairAPI.getMetaData returns this type.
Imports System.Runtime.InteropServices

Public Interface ISelectionMetaData
    Property ageWeight As String
    Property bred As String
    Property colourSex As String
    Property dam As String
    Property damSire As String
    Property daysSinceLastRun As String
    Property forecastPrice As String
    Property form As String
    Property jockey As String
    Property jockeyClaim As String
    Property officialRating As String
    Property owner As String
    Property saddleCloth As String
    Property selection As String
    Property sire As String
    Property stallDraw As String
    Property trainer As String
    Property wearing As String
End Interface

''' <summary>
''' The ProgId lets late-bound COM clients create the class by name. ClassInterfaceType.None exposes
''' no class interface, so COM sees only ISelectionMetaData members, and a property added to the
''' class alone stays hidden from COM.
''' </summary>
<ProgId("BettingAssistantBetfair.SelectionMeta")>
<ClassInterface(ClassInterfaceType.None)>
Public Class SelectionMetaData
    Implements ISelectionMetaData

    Property selection As String Implements ISelectionMetaData.selection
    Property saddleCloth As String Implements ISelectionMetaData.saddleCloth
    Property jockey As String Implements ISelectionMetaData.jockey
    Property trainer As String Implements ISelectionMetaData.trainer
    Property owner As String Implements ISelectionMetaData.owner

    Property ageWeight As String Implements ISelectionMetaData.ageWeight
    Property jockeyClaim As String Implements ISelectionMetaData.jockeyClaim

    Property bred As String Implements ISelectionMetaData.bred
    Property dam As String Implements ISelectionMetaData.dam
    Property sire As String Implements ISelectionMetaData.sire
    Property damSire As String Implements ISelectionMetaData.damSire
    Property colourSex As String Implements ISelectionMetaData.colourSex

    Property form As String Implements ISelectionMetaData.form
    Property officialRating As String Implements ISelectionMetaData.officialRating
    Property forecastPrice As String Implements ISelectionMetaData.forecastPrice
    ''' <summary>
    ''' Held as text, whereas getDaysSinceLastRun returns an Integer.
    ''' </summary>
    Property daysSinceLastRun As String Implements ISelectionMetaData.daysSinceLastRun
    Property wearing As String Implements ISelectionMetaData.wearing
    Property stallDraw As String Implements ISelectionMetaData.stallDraw

End Class
