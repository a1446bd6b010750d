Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices

''' <summary>
''' Error codes for invalid panel settings. Each value is distinct. The validation codes run one
''' apart, from -2147212404 up to -2147212371, so a new code can take the next free value without
''' clashing.
''' </summary>
Module modErrorList

    ''' <summary>
    ''' The two load codes sit apart from the validation range. Keep them distinct from every code
    ''' below.
    ''' </summary>
    Public Const ERR_LOADPIF As Integer = -2147212504 ' Error loading Pifxx.dat file.
    Public Const ERR_LOADPARAMS As Integer = -2147212503 ' Error setting/retrieving parameter.
    ''' <summary>
    ''' The four address codes are consecutive and in fragment order.
    ''' clsPhoneIPstring.GetErrorNumber maps fragments 0-3 onto them in this order.
    ''' </summary>
    Public Const ERR_INVALID_IP_ADDR1 As Integer = -2147212404 'Address 1
    Public Const ERR_INVALID_IP_ADDR2 As Integer = -2147212403 'Address 2
    Public Const ERR_INVALID_IP_ADDR3 As Integer = -2147212402 'Address 3
    Public Const ERR_INVALID_IP_ADDR4 As Integer = -2147212401 'Address 4
    Public Const ERR_INVALID_IP_FORMAT As Integer = -2147212400 'Invalid IP string format
    Public Const ERR_INVALID_SITECODE As Integer = -2147212399 'Invalid site Code
    Public Const ERR_INVALID_CARDDATA As Integer = -2147212398 'Invalid card data
    Public Const ERR_INVALID_DUPLICATE_CARDDATA As Integer = -2147212397 'Invalid duplicate card data
    Public Const ERR_INVALID_PASSCODE As Integer = -2147212396 'Invalid passcode
    Public Const ERR_INVALID_PASSCODE_LENGTH As Integer = -2147212395 'Invalid passcode length
    Public Const ERR_INVALIDPT As Integer = -2147212394 'Invalid point
    Public Const ERR_PT_NOT_ALLOWED As Integer = -2147212393 'Point type not allowed
    Public Const ERR_LAST_POINT As Integer = -2147212392 'Cannot remove last point
    Public Const ERR_NOT_OCTAL_POINT As Integer = -2147212391 'Point is not a valid octal point
    Public Const ERR_OUT_OF_RANGE As Integer = -2147212390 'Point is not in range
    Public Const ERR_NOT_INPUT As Integer = -2147212389 'Not an input type point
    Public Const ERR_NOT_OUTPUT As Integer = -2147212388 'Not an output type point
    Public Const ERR_PIN_EXISTS As Integer = -2147212387 'PIN already exists
    Public Const ERR_PIN_NOT_ALLOWED As Integer = -2147212386 'Pin not allowed
    Public Const ERR_POINTS_IN_USE As Integer = -2147212385 'Point already programmed
    Public Const ERR_CANNOT_VERIFY_POINT As Integer = -2147212384 'Cannot Verify point
    Public Const ERR_KYPD_ADDR_IN_USE As Integer = -2147212383 'This address 1-4 is already in use
    Public Const ERR_CANNOT_LATCH_POINT As Integer = -2147212382 'Cannot Latch/Pulse point
    Public Const ERR_MAX_PROG_POINTS_EXCEEDED As Integer = -2147212381 'Maximum number of points exceeded
    Public Const ERR_MAX_PROG_RESPONSE_POINTS_EXCEEDED As Integer = -2147212380 'Too many response points
    Public Const ERR_IOMODS_EXCEEDED_TO_PT128 As Integer = -2147212379 'Too many iomods
    Public Const ERR_IOMODS_EXCEEDED_TO_PT255 As Integer = -2147212378 'Too many iomods
    Public Const ERR_IOMOD_CANNOTVERIFY As Integer = -2147212377 'This iomod cannot verify
    Public Const ERR_MUXPOINTDOESNOTALLOW As Integer = -2147212376 'Must be less than 129
    Public Const ERR_IOMOD_CANNOTLATCH As Integer = -2147212375 'This iomod cannot latch
    ''' <summary>
    ''' Raised against the disable list, like the two codes that follow.
    ''' </summary>
    Public Const ERR_STARTAT_TOP As Integer = -2147212374 'startat cannot occur at top of disable list.
    Public Const ERR_DISABLETIME As Integer = -2147212373 'Disable time does not have event bit enabled.
    Public Const ERR_INVALID_DISABLE_POINT As Integer = -2147212372 'Invalid point in the disable parameter.
    Public Const ERR_NOT_VALID_OCTAL_POINT_RANGE As Integer = -2147212371 'Start point and End point are not in same group of 10

End Module
