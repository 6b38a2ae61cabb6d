' Turns a Windows Forms message into a readable name by converting its numeric code to hexadecimal
' text and comparing that text against a table of string constants. The constants are named after
' Windows message identifiers, plus two codes specific to this application. GetString is the only
' method and is Shared, so there is no instance and no shared state. When the code matches a
' constant, the constant's name is returned; when nothing matches, the hexadecimal text itself
' comes back. Because matching is done on text rather than numbers, every constant must be written
' in exactly the form that GetString's formatting step produces.
Namespace Classes
''' <summary>
''' Holds no instance state: every member is a constant or Shared, so callers use the class name
''' directly. The constants are String rather than Integer because GetString compares them with
''' hexadecimal text. A constant that is not written as uppercase hexadecimal of the same width as
''' the formatted code will never match.
''' </summary>
Public Class WM_Message

    ''' <summary>
    ''' Each Windows value here is four hexadecimal digits with leading zeros, e.g. code 15 is
    ''' written 000F and code 256 is written 0100. Hex produces uppercase letters, and Select Case
    ''' under Option Compare Binary compares case-sensitively, so the letters A to F in these values
    ''' must stay uppercase.
    ''' </summary>
    Public Const WM_NULL As String = "0000"
    Public Const WM_CREATE As String = "0001"
    Public Const WM_DESTROY As String = "0002"
    Public Const WM_MOVE As String = "0003"
    Public Const WM_SIZE As String = "0005"
    Public Const WM_ACTIVATE As String = "0006"
    Public Const WM_SETFOCUS As String = "0007"
    Public Const WM_KILLFOCUS As String = "0008"
    Public Const WM_ENABLE As String = "000A"
    Public Const WM_SETREDRAW As String = "000B"
    Public Const WM_SETTEXT As String = "000C"
    Public Const WM_GETTEXT As String = "000D"
    Public Const WM_GETTEXTLENGTH As String = "000E"
    Public Const WM_PAINT As String = "000F"
    Public Const WM_CLOSE As String = "0010"
    Public Const WM_QUERYENDSESSION As String = "0011"
    Public Const WM_QUIT As String = "0012"
    Public Const WM_QUERYOPEN As String = "0013"
    Public Const WM_ERASEBKGND As String = "0014"
    Public Const WM_SYSCOLORCHANGE As String = "0015"
    Public Const WM_ENDSESSION As String = "0016"
    Public Const WM_SHOWWINDOW As String = "0018"
    Public Const WM_WININICHANGE As String = "001A"
    Public Const WM_DEVMODECHANGE As String = "001B"
    Public Const WM_ACTIVATEAPP As String = "001C"
    Public Const WM_FONTCHANGE As String = "001D"
    Public Const WM_TIMECHANGE As String = "001E"
    Public Const WM_CANCELMODE As String = "001F"
    Public Const WM_SETCURSOR As String = "0020"
    Public Const WM_MOUSEACTIVATE As String = "0021"
    Public Const WM_CHILDACTIVATE As String = "0022"
    Public Const WM_QUEUESYNC As String = "0023"
    Public Const WM_GETMINMAXINFO As String = "0024"
    Public Const WM_PAINTICON As String = "0026"
    Public Const WM_ICONERASEBKGND As String = "0027"
    Public Const WM_NEXTDLGCTL As String = "0028"
    Public Const WM_SPOOLERSTATUS As String = "002A"
    Public Const WM_DRAWITEM As String = "002B"
    Public Const WM_MEASUREITEM As String = "002C"
    Public Const WM_DELETEITEM As String = "002D"
    Public Const WM_VKEYTOITEM As String = "002E"
    Public Const WM_CHARTOITEM As String = "002F"
    Public Const WM_SETFONT As String = "0030"
    Public Const WM_GETFONT As String = "0031"
    Public Const WM_SETHOTKEY As String = "0032"
    Public Const WM_GETHOTKEY As String = "0033"
    Public Const WM_QUERYDRAGICON As String = "0037"
    Public Const WM_COMPAREITEM As String = "0039"
    Public Const WM_COMPACTING As String = "0041"
    Public Const WM_COMMNOTIFY As String = "0044"
    Public Const WM_WINDOWPOSCHANGING As String = "0046"
    Public Const WM_WINDOWPOSCHANGED As String = "0047"
    Public Const WM_POWER As String = "0048"
    Public Const WM_COPYDATA As String = "004A"
    Public Const WM_CANCELJOURNAL As String = "004B"
    Public Const WM_NOTIFY As String = "004E"
    Public Const WM_INPUTLANGCHANGEREQUEST As String = "0050"
    Public Const WM_INPUTLANGCHANGE As String = "0051"
    Public Const WM_TCARD As String = "0052"
    Public Const WM_HELP As String = "0053"
    Public Const WM_USERCHANGED As String = "0054"
    Public Const WM_NOTIFYFORMAT As String = "0055"
    Public Const WM_CONTEXTMENU As String = "007B"
    Public Const WM_STYLECHANGING As String = "007C"
    Public Const WM_STYLECHANGED As String = "007D"
    Public Const WM_DISPLAYCHANGE As String = "007E"
    Public Const WM_GETICON As String = "007F"
    Public Const WM_SETICON As String = "0080"
    Public Const WM_NCCREATE As String = "0081"
    Public Const WM_NCDESTROY As String = "0082"
    Public Const WM_NCCALCSIZE As String = "0083"
    Public Const WM_NCHITTEST As String = "0084"
    Public Const WM_NCPAINT As String = "0085"
    Public Const WM_NCACTIVATE As String = "0086"
    Public Const WM_GETDLGCODE As String = "0087"
    Public Const WM_NCMOUSEMOVE As String = "00A0"
    Public Const WM_NCLBUTTONDOWN As String = "00A1"
    Public Const WM_NCLBUTTONUP As String = "00A2"
    Public Const WM_NCLBUTTONDBLCLK As String = "00A3"
    Public Const WM_NCRBUTTONDOWN As String = "00A4"
    Public Const WM_NCRBUTTONUP As String = "00A5"
    Public Const WM_NCRBUTTONDBLCLK As String = "00A6"
    Public Const WM_NCMBUTTONDOWN As String = "00A7"
    Public Const WM_NCMBUTTONUP As String = "00A8"
    Public Const WM_NCMBUTTONDBLCLK As String = "00A9"
    ''' <summary>
    ''' WM_KEYFIRST and WM_KEYDOWN both hold 0100. GetString has a case only for WM_KEYFIRST, so a
    ''' message with code 256 is reported as WM_KEYFIRST.
    ''' </summary>
    Public Const WM_KEYFIRST As String = "0100"
    Public Const WM_KEYDOWN As String = "0100"
    Public Const WM_KEYUP As String = "0101"
    Public Const WM_CHAR As String = "0102"
    Public Const WM_DEADCHAR As String = "0103"
    Public Const WM_SYSKEYDOWN As String = "0104"
    Public Const WM_SYSKEYUP As String = "0105"
    Public Const WM_SYSCHAR As String = "0106"
    Public Const WM_SYSDEADCHAR As String = "0107"
    ''' <summary>
    ''' WM_KEYLAST, 0108, has its own case in GetString, so code 264 is reported under this name
    ''' rather than WM_SYSDEADCHAR's neighbour.
    ''' </summary>
    Public Const WM_KEYLAST As String = "0108"
    Public Const WM_IME_STARTCOMPOSITION As String = "010D"
    Public Const WM_IME_ENDCOMPOSITION As String = "010E"
    Public Const WM_IME_COMPOSITION As String = "010F"
    ''' <summary>
    ''' Shares 010F with WM_IME_COMPOSITION. Only that name has a case in GetString, so code 271 is
    ''' always reported as WM_IME_COMPOSITION and this name is never returned.
    ''' </summary>
    Public Const WM_IME_KEYLAST As String = "010F"
    Public Const WM_INITDIALOG As String = "0110"
    Public Const WM_COMMAND As String = "0111"
    Public Const WM_SYSCOMMAND As String = "0112"
    Public Const WM_TIMER As String = "0113"
    Public Const WM_HSCROLL As String = "0114"
    Public Const WM_VSCROLL As String = "0115"
    Public Const WM_INITMENU As String = "0116"
    Public Const WM_INITMENUPOPUP As String = "0117"
    Public Const WM_MENUSELECT As String = "011F"
    Public Const WM_MENUCHAR As String = "0120"
    Public Const WM_ENTERIDLE As String = "0121"
    Public Const WM_CTLCOLORMSGBOX As String = "0132"
    Public Const WM_CTLCOLOREDIT As String = "0133"
    Public Const WM_CTLCOLORLISTBOX As String = "0134"
    Public Const WM_CTLCOLORBTN As String = "0135"
    Public Const WM_CTLCOLORDLG As String = "0136"
    Public Const WM_CTLCOLORSCROLLBAR As String = "0137"
    Public Const WM_CTLCOLORSTATIC As String = "0138"
    ''' <summary>
    ''' WM_MOUSEFIRST and WM_MOUSEMOVE both hold 0200. GetString has a case only for WM_MOUSEFIRST,
    ''' so mouse-move codes are reported under that name.
    ''' </summary>
    Public Const WM_MOUSEFIRST As String = "0200"
    Public Const WM_MOUSEMOVE As String = "0200"
    Public Const WM_LBUTTONDOWN As String = "0201"
    Public Const WM_LBUTTONUP As String = "0202"
    Public Const WM_LBUTTONDBLCLK As String = "0203"
    Public Const WM_RBUTTONDOWN As String = "0204"
    Public Const WM_RBUTTONUP As String = "0205"
    Public Const WM_RBUTTONDBLCLK As String = "0206"
    Public Const WM_MBUTTONDOWN As String = "0207"
    Public Const WM_MBUTTONUP As String = "0208"
    Public Const WM_MBUTTONDBLCLK As String = "0209"
    ''' <summary>
    ''' Shares 0209 with WM_MBUTTONDBLCLK, which has the only case for that value, so this name is
    ''' never returned by GetString.
    ''' </summary>
    Public Const WM_MOUSELAST As String = "0209"
    Public Const WM_PARENTNOTIFY As String = "0210"
    Public Const WM_ENTERMENULOOP As String = "0211"
    Public Const WM_EXITMENULOOP As String = "0212"
    Public Const WM_NEXTMENU As String = "0213"
    Public Const WM_SIZING As String = "0214"
    Public Const WM_CAPTURECHANGED As String = "0215"
    Public Const WM_MOVING As String = "0216"
    Public Const WM_POWERBROADCAST As String = "0218"
    Public Const WM_DEVICECHANGE As String = "0219"
    Public Const WM_IME_SETCONTEXT As String = "0281"
    Public Const WM_IME_NOTIFY As String = "0282"
    Public Const WM_IME_CONTROL As String = "0283"
    Public Const WM_IME_COMPOSITIONFULL As String = "0284"
    Public Const WM_IME_SELECT As String = "0285"
    Public Const WM_IME_CHAR As String = "0286"
    Public Const WM_IME_KEYDOWN As String = "0290"
    Public Const WM_IME_KEYUP As String = "0291"
    ''' <summary>
    ''' This block comes after the IME block in the listing even though its values are lower.
    ''' Listing order has no effect on lookups, because each Case compares by value. Order only
    ''' matters among cases that share a value in GetString, where the first one wins.
    ''' </summary>
    Public Const WM_MDICREATE As String = "0220"
    Public Const WM_MDIDESTROY As String = "0221"
    Public Const WM_MDIACTIVATE As String = "0222"
    Public Const WM_MDIRESTORE As String = "0223"
    Public Const WM_MDINEXT As String = "0224"
    Public Const WM_MDIMAXIMIZE As String = "0225"
    Public Const WM_MDITILE As String = "0226"
    Public Const WM_MDICASCADE As String = "0227"
    Public Const WM_MDIICONARRANGE As String = "0228"
    Public Const WM_MDIGETACTIVE As String = "0229"
    Public Const WM_MDISETMENU As String = "0230"
    Public Const WM_ENTERSIZEMOVE As String = "0231"
    Public Const WM_EXITSIZEMOVE As String = "0232"
    Public Const WM_DROPFILES As String = "0233"
    Public Const WM_MDIREFRESHMENU As String = "0234"
    Public Const WM_CUT As String = "0300"
    Public Const WM_COPY As String = "0301"
    Public Const WM_PASTE As String = "0302"
    Public Const WM_CLEAR As String = "0303"
    Public Const WM_UNDO As String = "0304"
    Public Const WM_RENDERFORMAT As String = "0305"
    Public Const WM_RENDERALLFORMATS As String = "0306"
    Public Const WM_DESTROYCLIPBOARD As String = "0307"
    Public Const WM_DRAWCLIPBOARD As String = "0308"
    Public Const WM_PAINTCLIPBOARD As String = "0309"
    Public Const WM_VSCROLLCLIPBOARD As String = "030A"
    Public Const WM_SIZECLIPBOARD As String = "030B"
    Public Const WM_ASKCBFORMATNAME As String = "030C"
    Public Const WM_CHANGECBCHAIN As String = "030D"
    Public Const WM_HSCROLLCLIPBOARD As String = "030E"
    Public Const WM_QUERYNEWPALETTE As String = "030F"
    Public Const WM_PALETTEISCHANGING As String = "0310"
    Public Const WM_PALETTECHANGED As String = "0311"
    Public Const WM_HOTKEY As String = "0312"
    Public Const WM_PRINT As String = "0317"
    Public Const WM_PRINTCLIENT As String = "0318"
    ''' <summary>
    ''' From here to WM_PENWINLAST, the FIRST and LAST pairs mark the ends of ranges. GetString
    ''' tests them for equality only, so a code strictly inside a range, e.g. 0359, matches nothing
    ''' and is returned as its hexadecimal text.
    ''' </summary>
    Public Const WM_HANDHELDFIRST As String = "0358"
    Public Const WM_HANDHELDLAST As String = "035F"
    Public Const WM_AFXFIRST As String = "0360"
    Public Const WM_AFXLAST As String = "037F"
    Public Const WM_PENWINFIRST As String = "0380"
    Public Const WM_PENWINLAST As String = "038F"
    ''' <summary>
    ''' WM_APP and WM_USER are bases for further codes, but GetString matches only their exact
    ''' values. For example, 0401 or 8001 falls through and comes back as hexadecimal text, not as
    ''' WM_USER or WM_APP.
    ''' </summary>
    Public Const WM_APP As String = "8000"
    Public Const WM_USER As String = "0400"


    '-- Constante provenant de l'application DALDATOR !

    Public Const DALDATOR_RangeXzoomEnabledChanged As String = "F00001"
    ''' <summary>
    ''' This constant and the one above it are six hexadecimal digits, wider than the four-digit
    ''' Windows codes; for example, Hex(&amp;HF00001) gives F00001. They can only match in GetString
    ''' if the formatting step keeps every digit instead of cutting the text to four characters.
    ''' </summary>
    Public Const DALDATOR_RangeYzoomEnabledChanged As String = "F00002"

    ''' <summary>
    ''' Reads only m.Msg; the handle, WParam and LParam of the message are not used. For example,
    ''' Msg 15 gives Hex text F, which, widened to 000F, matches WM_PAINT and returns the text
    ''' WM_PAINT.
    ''' </summary>
    Public Shared Function GetString(ByVal m As System.Windows.Forms.Message) As String
        ' Hex yields uppercase digits with no leading zeros, e.g. Hex(15) is F and Hex(256) is
        ' 100. Every Windows constant carries four digits, so the text has to reach that width
        ' before the Select can match. A negative Msg gives the two's-complement form, e.g.
        ' Hex(-1) is FFFFFFFF, which matches no case.
        Dim msg As String = StringEx.FormatString(Hex(m.Msg), 4)


        ' Select Case tests the cases from top to bottom and takes the first match. The variable
        ' msg holds the hexadecimal text on entry and is overwritten with a name only when a case
        ' matches.
        Select Case msg


            ' Each case assigns text spelled exactly like its constant's name. When adding a
            ' constant, also add a case here with the same spelling; otherwise that code is only
            ' ever returned as hexadecimal.
            Case WM_NULL
                msg = "WM_NULL"
            Case WM_CREATE
                msg = "WM_CREATE"
            Case WM_DESTROY
                msg = "WM_DESTROY"
            Case WM_MOVE
                msg = "WM_MOVE"
            Case WM_SIZE
                msg = "WM_SIZE"
            Case WM_ACTIVATE
                msg = "WM_ACTIVATE"
            Case WM_SETFOCUS
                msg = "WM_SETFOCUS"
            Case WM_KILLFOCUS
                msg = "WM_KILLFOCUS"
            Case WM_ENABLE
                msg = "WM_ENABLE"
            Case WM_SETREDRAW
                msg = "WM_SETREDRAW"
            Case WM_SETTEXT
                msg = "WM_SETTEXT"
            Case WM_GETTEXT
                msg = "WM_GETTEXT"
            Case WM_GETTEXTLENGTH
                msg = "WM_GETTEXTLENGTH"
            Case WM_PAINT
                msg = "WM_PAINT"
            Case WM_CLOSE
                msg = "WM_CLOSE"
            Case WM_QUERYENDSESSION
                msg = "WM_QUERYENDSESSION"
            Case WM_QUIT
                msg = "WM_QUIT"
            Case WM_QUERYOPEN
                msg = "WM_QUERYOPEN"
            Case WM_ERASEBKGND
                msg = "WM_ERASEBKGND"
            Case WM_SYSCOLORCHANGE
                msg = "WM_SYSCOLORCHANGE"
            Case WM_ENDSESSION
                msg = "WM_ENDSESSION"
            Case WM_SHOWWINDOW
                msg = "WM_SHOWWINDOW"
            Case WM_WININICHANGE
                msg = "WM_WININICHANGE"
            Case WM_DEVMODECHANGE
                msg = "WM_DEVMODECHANGE"
            Case WM_ACTIVATEAPP
                msg = "WM_ACTIVATEAPP"
            Case WM_FONTCHANGE
                msg = "WM_FONTCHANGE"
            Case WM_TIMECHANGE
                msg = "WM_TIMECHANGE"
            Case WM_CANCELMODE
                msg = "WM_CANCELMODE"
            Case WM_SETCURSOR
                msg = "WM_SETCURSOR"
            Case WM_MOUSEACTIVATE
                msg = "WM_MOUSEACTIVATE"
            Case WM_CHILDACTIVATE
                msg = "WM_CHILDACTIVATE"
            Case WM_QUEUESYNC
                msg = "WM_QUEUESYNC"
            Case WM_GETMINMAXINFO
                msg = "WM_GETMINMAXINFO"
            Case WM_PAINTICON
                msg = "WM_PAINTICON"
            Case WM_ICONERASEBKGND
                msg = "WM_ICONERASEBKGND"
            Case WM_NEXTDLGCTL
                msg = "WM_NEXTDLGCTL"
            Case WM_SPOOLERSTATUS
                msg = "WM_SPOOLERSTATUS"
            Case WM_DRAWITEM
                msg = "WM_DRAWITEM"
            Case WM_MEASUREITEM
                msg = "WM_MEASUREITEM"
            Case WM_DELETEITEM
                msg = "WM_DELETEITEM"
            Case WM_VKEYTOITEM
                msg = "WM_VKEYTOITEM"
            Case WM_CHARTOITEM
                msg = "WM_CHARTOITEM"
            Case WM_SETFONT
                msg = "WM_SETFONT"
            Case WM_GETFONT
                msg = "WM_GETFONT"
            Case WM_SETHOTKEY
                msg = "WM_SETHOTKEY"
            Case WM_GETHOTKEY
                msg = "WM_GETHOTKEY"
            Case WM_QUERYDRAGICON
                msg = "WM_QUERYDRAGICON"
            Case WM_COMPAREITEM
                msg = "WM_COMPAREITEM"
            Case WM_COMPACTING
                msg = "WM_COMPACTING"
            Case WM_COMMNOTIFY
                msg = "WM_COMMNOTIFY"
            Case WM_WINDOWPOSCHANGING
                msg = "WM_WINDOWPOSCHANGING"
            Case WM_WINDOWPOSCHANGED
                msg = "WM_WINDOWPOSCHANGED"
            Case WM_POWER
                msg = "WM_POWER"
            Case WM_COPYDATA
                msg = "WM_COPYDATA"
            Case WM_CANCELJOURNAL
                msg = "WM_CANCELJOURNAL"
            Case WM_NOTIFY
                msg = "WM_NOTIFY"
            Case WM_INPUTLANGCHANGEREQUEST
                msg = "WM_INPUTLANGCHANGEREQUEST"
            Case WM_INPUTLANGCHANGE
                msg = "WM_INPUTLANGCHANGE"
            Case WM_TCARD
                msg = "WM_TCARD"
            Case WM_HELP
                msg = "WM_HELP"
            Case WM_USERCHANGED
                msg = "WM_USERCHANGED"
            Case WM_NOTIFYFORMAT
                msg = "WM_NOTIFYFORMAT"
            Case WM_CONTEXTMENU
                msg = "WM_CONTEXTMENU"
            Case WM_STYLECHANGING
                msg = "WM_STYLECHANGING"
            Case WM_STYLECHANGED
                msg = "WM_STYLECHANGED"
            Case WM_DISPLAYCHANGE
                msg = "WM_DISPLAYCHANGE"
            Case WM_GETICON
                msg = "WM_GETICON"
            Case WM_SETICON
                msg = "WM_SETICON"
            Case WM_NCCREATE
                msg = "WM_NCCREATE"
            Case WM_NCDESTROY
                msg = "WM_NCDESTROY"
            Case WM_NCCALCSIZE
                msg = "WM_NCCALCSIZE"
            Case WM_NCHITTEST
                msg = "WM_NCHITTEST"
            Case WM_NCPAINT
                msg = "WM_NCPAINT"
            Case WM_NCACTIVATE
                msg = "WM_NCACTIVATE"
            Case WM_GETDLGCODE
                msg = "WM_GETDLGCODE"
            Case WM_NCMOUSEMOVE
                msg = "WM_NCMOUSEMOVE"
            Case WM_NCLBUTTONDOWN
                msg = "WM_NCLBUTTONDOWN"
            Case WM_NCLBUTTONUP
                msg = "WM_NCLBUTTONUP"
            Case WM_NCLBUTTONDBLCLK
                msg = "WM_NCLBUTTONDBLCLK"
            Case WM_NCRBUTTONDOWN
                msg = "WM_NCRBUTTONDOWN"
            Case WM_NCRBUTTONUP
                msg = "WM_NCRBUTTONUP"
            Case WM_NCRBUTTONDBLCLK
                msg = "WM_NCRBUTTONDBLCLK"
            Case WM_NCMBUTTONDOWN
                msg = "WM_NCMBUTTONDOWN"
            Case WM_NCMBUTTONUP
                msg = "WM_NCMBUTTONUP"
            Case WM_NCMBUTTONDBLCLK
                msg = "WM_NCMBUTTONDBLCLK"
            ' There is no case for WM_KEYDOWN. Since it has the same value as WM_KEYFIRST, a
            ' second case for it would never be reached, because the first matching case wins.
            Case WM_KEYFIRST
                msg = "WM_KEYFIRST"
            Case WM_KEYUP
                msg = "WM_KEYUP"
            Case WM_CHAR
                msg = "WM_CHAR"
            Case WM_DEADCHAR
                msg = "WM_DEADCHAR"
            Case WM_SYSKEYDOWN
                msg = "WM_SYSKEYDOWN"
            Case WM_SYSKEYUP
                msg = "WM_SYSKEYUP"
            Case WM_SYSCHAR
                msg = "WM_SYSCHAR"
            Case WM_SYSDEADCHAR
                msg = "WM_SYSDEADCHAR"
            Case WM_KEYLAST
                msg = "WM_KEYLAST"
            Case WM_IME_STARTCOMPOSITION
                msg = "WM_IME_STARTCOMPOSITION"
            Case WM_IME_ENDCOMPOSITION
                msg = "WM_IME_ENDCOMPOSITION"
            ' Also catches 010F, the value of WM_IME_KEYLAST, which has no case of its own.
            Case WM_IME_COMPOSITION
                msg = "WM_IME_COMPOSITION"
            Case WM_INITDIALOG
                msg = "WM_INITDIALOG"
            Case WM_COMMAND
                msg = "WM_COMMAND"
            Case WM_SYSCOMMAND
                msg = "WM_SYSCOMMAND"
            Case WM_TIMER
                msg = "WM_TIMER"
            Case WM_HSCROLL
                msg = "WM_HSCROLL"
            Case WM_VSCROLL
                msg = "WM_VSCROLL"
            Case WM_INITMENU
                msg = "WM_INITMENU"
            Case WM_INITMENUPOPUP
                msg = "WM_INITMENUPOPUP"
            Case WM_MENUSELECT
                msg = "WM_MENUSELECT"
            Case WM_MENUCHAR
                msg = "WM_MENUCHAR"
            Case WM_ENTERIDLE
                msg = "WM_ENTERIDLE"
            Case WM_CTLCOLORMSGBOX
                msg = "WM_CTLCOLORMSGBOX"
            Case WM_CTLCOLOREDIT
                msg = "WM_CTLCOLOREDIT"
            Case WM_CTLCOLORLISTBOX
                msg = "WM_CTLCOLORLISTBOX"
            Case WM_CTLCOLORBTN
                msg = "WM_CTLCOLORBTN"
            Case WM_CTLCOLORDLG
                msg = "WM_CTLCOLORDLG"
            Case WM_CTLCOLORSCROLLBAR
                msg = "WM_CTLCOLORSCROLLBAR"
            Case WM_CTLCOLORSTATIC
                msg = "WM_CTLCOLORSTATIC"
            ' Catches 0200, so every mouse-move message is reported as WM_MOUSEFIRST; there is no
            ' separate case for WM_MOUSEMOVE.
            Case WM_MOUSEFIRST
                msg = "WM_MOUSEFIRST"
            Case WM_LBUTTONDOWN
                msg = "WM_LBUTTONDOWN"
            Case WM_LBUTTONUP
                msg = "WM_LBUTTONUP"
            Case WM_LBUTTONDBLCLK
                msg = "WM_LBUTTONDBLCLK"
            Case WM_RBUTTONDOWN
                msg = "WM_RBUTTONDOWN"
            Case WM_RBUTTONUP
                msg = "WM_RBUTTONUP"
            Case WM_RBUTTONDBLCLK
                msg = "WM_RBUTTONDBLCLK"
            Case WM_MBUTTONDOWN
                msg = "WM_MBUTTONDOWN"
            Case WM_MBUTTONUP
                msg = "WM_MBUTTONUP"
            ' Also the only match for WM_MOUSELAST, which shares 0209 with this constant.
            Case WM_MBUTTONDBLCLK
                msg = "WM_MBUTTONDBLCLK"
            Case WM_PARENTNOTIFY
                msg = "WM_PARENTNOTIFY"
            Case WM_ENTERMENULOOP
                msg = "WM_ENTERMENULOOP"
            Case WM_EXITMENULOOP
                msg = "WM_EXITMENULOOP"
            Case WM_NEXTMENU
                msg = "WM_NEXTMENU"
            Case WM_SIZING
                msg = "WM_SIZING"
            Case WM_CAPTURECHANGED
                msg = "WM_CAPTURECHANGED"
            Case WM_MOVING
                msg = "WM_MOVING"
            Case WM_POWERBROADCAST
                msg = "WM_POWERBROADCAST"
            Case WM_DEVICECHANGE
                msg = "WM_DEVICECHANGE"
            Case WM_IME_SETCONTEXT
                msg = "WM_IME_SETCONTEXT"
            Case WM_IME_NOTIFY
                msg = "WM_IME_NOTIFY"
            Case WM_IME_CONTROL
                msg = "WM_IME_CONTROL"
            Case WM_IME_COMPOSITIONFULL
                msg = "WM_IME_COMPOSITIONFULL"
            Case WM_IME_SELECT
                msg = "WM_IME_SELECT"
            Case WM_IME_CHAR
                msg = "WM_IME_CHAR"
            Case WM_IME_KEYDOWN
                msg = "WM_IME_KEYDOWN"
            Case WM_IME_KEYUP
                msg = "WM_IME_KEYUP"
            Case WM_MDICREATE
                msg = "WM_MDICREATE"
            Case WM_MDIDESTROY
                msg = "WM_MDIDESTROY"
            Case WM_MDIACTIVATE
                msg = "WM_MDIACTIVATE"
            Case WM_MDIRESTORE
                msg = "WM_MDIRESTORE"
            Case WM_MDINEXT
                msg = "WM_MDINEXT"
            Case WM_MDIMAXIMIZE
                msg = "WM_MDIMAXIMIZE"
            Case WM_MDITILE
                msg = "WM_MDITILE"
            Case WM_MDICASCADE
                msg = "WM_MDICASCADE"
            Case WM_MDIICONARRANGE
                msg = "WM_MDIICONARRANGE"
            Case WM_MDIGETACTIVE
                msg = "WM_MDIGETACTIVE"
            Case WM_MDISETMENU
                msg = "WM_MDISETMENU"
            Case WM_ENTERSIZEMOVE
                msg = "WM_ENTERSIZEMOVE"
            Case WM_EXITSIZEMOVE
                msg = "WM_EXITSIZEMOVE"
            Case WM_DROPFILES
                msg = "WM_DROPFILES"
            Case WM_MDIREFRESHMENU
                msg = "WM_MDIREFRESHMENU"
            Case WM_CUT
                msg = "WM_CUT"
            Case WM_COPY
                msg = "WM_COPY"
            Case WM_PASTE
                msg = "WM_PASTE"
            Case WM_CLEAR
                msg = "WM_CLEAR"
            Case WM_UNDO
                msg = "WM_UNDO"
            Case WM_RENDERFORMAT
                msg = "WM_RENDERFORMAT"
            Case WM_RENDERALLFORMATS
                msg = "WM_RENDERALLFORMATS"
            Case WM_DESTROYCLIPBOARD
                msg = "WM_DESTROYCLIPBOARD"
            Case WM_DRAWCLIPBOARD
                msg = "WM_DRAWCLIPBOARD"
            Case WM_PAINTCLIPBOARD
                msg = "WM_PAINTCLIPBOARD"
            Case WM_VSCROLLCLIPBOARD
                msg = "WM_VSCROLLCLIPBOARD"
            Case WM_SIZECLIPBOARD
                msg = "WM_SIZECLIPBOARD"
            Case WM_ASKCBFORMATNAME
                msg = "WM_ASKCBFORMATNAME"
            Case WM_CHANGECBCHAIN
                msg = "WM_CHANGECBCHAIN"
            Case WM_HSCROLLCLIPBOARD
                msg = "WM_HSCROLLCLIPBOARD"
            Case WM_QUERYNEWPALETTE
                msg = "WM_QUERYNEWPALETTE"
            Case WM_PALETTEISCHANGING
                msg = "WM_PALETTEISCHANGING"
            Case WM_PALETTECHANGED
                msg = "WM_PALETTECHANGED"
            Case WM_HOTKEY
                msg = "WM_HOTKEY"
            Case WM_PRINT
                msg = "WM_PRINT"
            Case WM_PRINTCLIENT
                msg = "WM_PRINTCLIENT"
            ' From here to WM_PENWINLAST, only the exact boundary values are named. Codes between
            ' a FIRST and its LAST reach Case Else.
            Case WM_HANDHELDFIRST
                msg = "WM_HANDHELDFIRST"
            Case WM_HANDHELDLAST
                msg = "WM_HANDHELDLAST"
            Case WM_AFXFIRST
                msg = "WM_AFXFIRST"
            Case WM_AFXLAST
                msg = "WM_AFXLAST"
            Case WM_PENWINFIRST
                msg = "WM_PENWINFIRST"
            Case WM_PENWINLAST
                msg = "WM_PENWINLAST"
            ' WM_APP matches 8000 only, and WM_USER matches 0400 only. Offsets from either base
            ' are not recognised here.
            Case WM_APP
                msg = "WM_APP"
            Case WM_USER
                msg = "WM_USER"

                '-- Propre à notre stack !

            Case DALDATOR_RangeXzoomEnabledChanged
                msg = "DALDATOR_RangeXzoomEnabledChanged"
            ' The two application codes are compared like the others, so their six-digit text must
            ' reach this Select unchanged to be named.
            Case DALDATOR_RangeYzoomEnabledChanged
                msg = "DALDATOR_RangeYzoomEnabledChanged"


            ' Case Else has no statements, so an unknown code leaves msg holding the formatted
            ' hexadecimal text; the method still returns a value instead of an empty result.
            Case Else

        End Select
        ' The result is either a name from the cases above or hexadecimal text. Callers can tell
        ' them apart because every name contains an underscore and hexadecimal text never does.
        Return msg
    End Function

End Class
End Namespace
