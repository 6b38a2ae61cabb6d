Option Explicit On
Option Infer On
Option Strict On


Namespace Enums

#Region "ThermoVision"

#Region "Controls - DigitalDisplayControl"

    ''' <summary>
    ''' Members after the first take the next values, 1 and 2, so inserting a member renumbers every
    ''' later one for any code that keeps the numbers.
    ''' </summary>
    Public Enum DigitalDisplayKeys
        ''' <summary>
        ''' Enthält Integer den Index in valueRangeCollection auf ein Threshold Wert
        ''' </summary>
        ''' <remarks></remarks>
        SwitchContactCollection_Item_Index_Threshold = 0

        ''' <summary>
        ''' Enthält Integer die valueRangeCollection.Count
        ''' </summary>
        ''' <remarks></remarks>
        SwitchContactCollectionCount

        ''' <summary>
        ''' Enthält Color dieser Farbe ist die Hintergrund Farbe beim 7 Segment
        ''' </summary>
        ''' <remarks></remarks>
        DefaultColor
    End Enum

    ''' <summary>
    ''' Alle Keys die ab oder gleich "Nr__" dann folgt die Nummer für den Key (wie Nr_2)
    ''' </summary>
    ''' <remarks>WICHTIG: Sollen nur einzelne davon verwenden werden, dann den Subkey Separater verwenden ":"
    ''' <para>- "Nr___" darf nie verwendet werden, immer nur "Nr_" </para></remarks>
    Public Enum DigitalDisplayControlExKeys
        ''' <summary>
        ''' Enthält String der Name der SwitchContact, Nr_0x Zahlen abhängig!!
        ''' </summary>
        ''' <remarks></remarks>
        SwitchContact_Nr_Name = 0

        ''' <summary>
        ''' Enthält Integer den WertColor A der SwitchContact, Nr_0x Zahlen abhängig!!
        ''' </summary>
        ''' <remarks></remarks>
        SwitchContact_Nr_Color_A
        ''' <summary>
        ''' Enthält Integer den WertColor R der SwitchContact, Nr_0x Zahlen abhängig!!
        ''' </summary>
        ''' <remarks></remarks>
        SwitchContact_Nr_Color_R
        ''' <summary>
        ''' Enthält Integer den WertColor G der SwitchContact, Nr_0x Zahlen abhängig!!
        ''' </summary>
        ''' <remarks></remarks>
        SwitchContact_Nr_Color_G
        ''' <summary>
        ''' Enthält Integer den WertColor B der SwitchContact, Nr_0x Zahlen abhängig!!
        ''' </summary>
        ''' <remarks></remarks>
        SwitchContact_Nr_Color_B

        ''' <summary>
        ''' Enthält Integer den WertThreshold der SwitchContact, Nr_0x Zahlen abhängig!!
        ''' </summary>
        ''' <remarks></remarks>
        SwitchContact_Nr_Threshold

        ''' <summary>
        ''' Enthält Integer Wert unter den OVEr 
        ''' </summary>
        ''' <remarks></remarks>
        valueRange_Min

        ''' <summary>
        ''' Enthält Integer Wert überUnder LOW 
        ''' </summary>
        ''' <remarks></remarks>
        valueRange_Max

        ''' <summary>
        ''' Enthält den wert der is darstellen soll
        ''' </summary>
        ''' <remarks></remarks>
        ActiveColorOption

    End Enum

#End Region

#Region "Common - Settings - FrameRecord"

    ''' <summary>
    ''' Alle Keys welche für Settings und Dialoge verwendet werden.
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum FrameRecordSettingsDialogKeys
        ''' <summary>
        ''' Enthält String die den FileName veinsschliesslich des Pfades beinhaltet
        ''' </summary>
        ''' <remarks></remarks>
        Filename = 0

        ''' <summary>
        ''' Enthält FrameRecordCodec die den zu verwendeten Codec beinhaltet
        ''' </summary>
        ''' <remarks></remarks>
        FrameRecordCodec = 1

        ''' <summary>
        ''' Enthält RoiStatus der enum welcher beschreibt ob immer Punkte aufgezeichnet werden aber nur wo 
        ''' RoiStatus.None (enabled & valid) übergebende Parameter der MaxThreadTemp darin aufgezeichnet werden 
        ''' </summary>
        ''' <remarks></remarks>
        RecordThresholdOption = 2

        ''' <summary>
        ''' Enthält Integer welche die Temperature beinhaltet, ab sie Punkte zu Record geben
        ''' </summary>
        ''' <remarks></remarks>
        RecordThresholdTemperature = 3
    End Enum

#End Region

#End Region

#Region "CaptureHandling"

#End Region

#Region "Extensions && Compatibility Classes"

    ''' <summary>
    ''' Values follow listing order: None is 0, NoIDIsSet 1, IgnoreSaveHandle 2, [Nothing] 3.
    ''' Reordering or inserting a member shifts every value after it.
    ''' </summary>
    Public Enum Ex
        None
        NoIDIsSet
        ''' <summary>
        ''' Saves has to be be handeled   
        ''' <para>- Ex.None   </para>
        ''' <para>- Ex.NoIDIsSet </para>
        ''' <para>- warning when saving</para>
        ''' </summary>
        ''' <remarks></remarks>
        IgnoreSaveHandle
        ''' <summary>
        ''' Brackets are needed because Nothing is a Visual Basic keyword. Elsewhere it is written
        ''' Ex.Nothing.
        ''' </summary>
        [Nothing]
        MinMaxEqually
        VALUE_Not_Readed
        InCompatible
        ObjectNotInitialized
        ObjectNotPresented
        ObjectDisposed
        ObjectNotRunning
        ParentNotSet

    End Enum

#End Region

#Region "Hardware - DALDATOR - IS6"

#Region "Pyrometer Data"

#Region "Offline Mode"
    ''' <summary>
    ''' None is 0, the value of an unassigned variable, so a check that never ran reads as None
    ''' rather than Ok.
    ''' </summary>
    Public Enum CHECKRESULT
        None
        Ok
        Err
        Offline
    End Enum
#End Region

#End Region

#End Region

#Region "Own Implementation"

#Region "DataHandling"

#Region "Pointer (Access)"

    ''' <summary>
    ''' None is 0, so a direction that was never set reads as None.
    ''' </summary>
    Public Enum LutIndexSelectDirection
        None
        UpDown
        DownUp
    End Enum

#End Region

#Region "Collections"



#End Region

#End Region

#Region "Draw"

    ''' <summary>
    ''' Basic Draw Type
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DrawToolType
        ''' <summary>
        ''' Pointer is 0 and so is the tool of an unassigned variable.
        ''' </summary>
        Pointer
        Rectangle
        Ellipse
        Line
        Polygon
        Point
        Label
    End Enum

    ''' <summary>
    ''' Basic Draw DeInterlace
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DeInterlace
        ''' <summary>
        ''' Off is 0, so deinterlacing stays off unless set.
        ''' </summary>
        Off
        Even
        Odd
    End Enum

    ''' <summary>
    ''' The values are single bits so they can be combined with Or and tested with And. For example
    ''' Color Or Text = 5. Without the Flags attribute, ToString of such a combination gives "5",
    ''' not the names.
    ''' </summary>
    Public Enum DrawSupportedProperties
        Color = 1
        Width = 2
        Text = 4
        DeInterlace = 8
    End Enum

    ''' <summary>
    ''' None is 0, the default of an unassigned selection mode.
    ''' </summary>
    Public Enum DrawSelectionMode
        None
        NetSelection
        Move
        Size
        Copy
    End Enum

    ''' <summary>
    ''' None is 0, so a paint call with no target set reads as None.
    ''' </summary>
    Public Enum DrawingFnc
        None
        ''' <summary>
        ''' Draw the calling Paint Method on a Frame
        ''' </summary>
        Frame
        ''' <summary>
        ''' [CreateBitmap] the calling Paint Method - on a Bitmap
        ''' </summary>
        Bitmap
    End Enum

    ''' <summary>
    ''' Describes the handling type of the draw-lists
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum DrawObjectHandlingType
        ''' <summary>
        ''' <para>Eine Draw Objekt wurde erfolgreich erzeugt und der Draw-Parent-List hizugefügt.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Created

        ''' <summary>
        ''' <para>Das zu verschiebende Draw Objekt wurde wärend des Move-Events selektiert und wird gerade verschoben.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Move

        ''' <summary>
        ''' <para>Das bewegte (selektierte Draw Objekt) wurde losgelassen .</para>
        ''' </summary>
        ''' <remarks></remarks>
        Moved

        ''' <summary>
        ''' <para>Das zu verschiebende Draw Objekt wurde selektiert und wird gerade verschoben.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Resize

        ''' <summary>
        ''' <para>Das bewegte (selektierte Draw Objekt) wurde losgelassen .</para>
        ''' </summary>
        ''' <remarks></remarks>
        Resized

        ''' <summary>
        ''' <para>Das aktuell seletierte Draw Objekt wurde in die Zwischenablage kopiert.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Copy

        ''' <summary>
        ''' <para>Das aktuell kopierte oder geschnittene Object befindet sich in der Zwischenablage.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Paste

        ''' <summary>
        ''' <para>Ein seletiertes Objekt wurde von der Draw-Parent-List gelöscht.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Deleted

        ''' <summary>
        ''' <para>Ein seletiertes Objekt wurde doppel angeklickt.</para>
        ''' </summary>
        ''' <remarks></remarks>
        DoubleClick

        Paint

        ''' <summary>
        ''' <para>Ein Projekt-File wurde erfolgreich geladen.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Load

        ''' <summary>
        ''' <para>Ein Projekt-File wurde erfolgreich gespeichert.</para>
        ''' </summary>
        ''' <remarks></remarks>
        Save

        ''' <summary>
        ''' Brackets are needed because Select is a Visual Basic keyword.
        ''' </summary>
        [Select]
        Unselect
        MoveToFront
        MoveToBack

        Proprties

    End Enum

#End Region

#Region "Graphics"


#End Region

#End Region

#Region "ToBeReviewed"

#Region "Draw"


    ''' <summary>
    ''' WARNING is 0 and so is the default. [ERROR] needs brackets because Error is a Visual Basic
    ''' keyword.
    ''' </summary>
    Public Enum DebugMsgType
        WARNING
        [ERROR]
        INFO
    End Enum

#End Region

#Region "StatusAndTyping"

#Region "Ini File Handling - Load Setting"

#End Region

#End Region

#Region "Messaging"

#End Region

#Region "Test"

    ''' <summary>
    ''' None is 1, not 0, so a variable left at its default of 0 matches no member. EmptyLUT,
    ''' EmptyBmp and EmptyMask are the bits 2, 4 and 8, and All = 2 + 4 + 8 = 14. Test one case with
    ''' (value And EmptyLUT) &lt;&gt; 0.
    ''' </summary>
    Public Enum ExceptionType

        ''' <summary>
        ''' 'IfIsNotEmptyThenLut,IfIsNotEmptyThenBmp,IfIsNotEmptyThanMask = False
        ''' </summary>
        ''' <remarks></remarks>
        None = 1


        ''' <summary>
        ''' IfIsNotEmptyThanLut = 1
        ''' </summary>
        ''' <remarks></remarks>
        EmptyLUT = 2

        ''' <summary>
        ''' IfIsNotEmptyThanBmp = 1
        ''' </summary>
        ''' <remarks></remarks>
        EmptyBmp = 4

        ''' <summary>
        ''' IfIsNotEmptyThanMask = 1
        ''' </summary>
        ''' <remarks></remarks>
        EmptyMask = 8

        ''' <summary>
        ''' IfIsNotEmptyThenLut + IfIsNotEmptyThenBmp + IfIsNotEmptyThanMask = 14 
        ''' </summary>
        ''' <remarks></remarks>
        All = 14

    End Enum

#End Region

#Region "Display"

#End Region

#End Region

End Namespace
