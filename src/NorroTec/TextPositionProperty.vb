' Holds the settings that place text relative to a bounding block. There are three settings: a
' packed justify byte, one of nine grid positions, and a stacking direction for multiple lines.
' The constructor builds a list of localized alignment labels in enum order. GetAlignString and
' the shared GetPositionInBoundBlock convert between a position and its label, and each falls back
' to top-left when nothing matches. vertical_justify and horizontal_justify split the justify byte
' into its two nibbles.
Imports System.Math

Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.ApplicationServices

Imports norroTec.ShapeMng

Namespace NorroTec

    Public Class TextPositionProperty
        ''' <summary>
        ''' The positions run in row order: top, middle and bottom rows, each from left to right.
        ''' With TPBB_TL = 0, the values run from 0 to 8.
        ''' </summary>
        Public Enum TextPositionInBoundBlock
            TPBB_TL = 0  '左上角
            TPBB_TC
            TPBB_TR
            TPBB_ML
            TPBB_MC
            TPBB_MR
            TPBB_BL
            TPBB_BC
            TPBB_BR
        End Enum

        Public Enum MultiTextStack
            MTS_HORZ = 0 '積み重ね方向(文字列の行を参照ブロックに対して左から右、または右から左に積み重ねる)
            MTS_VERT
        End Enum
        ''' <summary>
        ''' Vertical flags sit in the low nibble and horizontal flags in the high nibble, so one
        ''' byte can carry one of each. For example, POS_VERT_BELOW Or POS_HORZ_RIGHT = 4 + 64 = 68
        ''' (&amp;H44).
        ''' </summary>
        Public Const POS_VERT_ABOVE As Byte = 1
        Public Const POS_VERT_MIDDLE As Byte = 2
        Public Const POS_VERT_BELOW As Byte = 4
        Public Const POS_HORZ_LEFT As Byte = 16
        Public Const POS_HORZ_CENTER As Byte = 32
        Public Const POS_HORZ_RIGHT As Byte = 64

        ''' <summary>
        ''' Labels are added in the same order as TextPositionInBoundBlock, so a label's index in
        ''' the collection equals its enum value; index 4 is the MC label.
        ''' </summary>
        Public Sub New()
            m_arAlignString = New System.Collections.Specialized.StringCollection()
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_TL)
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_TC)
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_TR)
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_ML)
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_MC)
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_MR)
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_BL)
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_BC)
            m_arAlignString.Add(My.Resources.Resources.IDS_ALIGN_BR)
        End Sub

        ''' <summary>
        ''' Holds the combined POS_VERT_* and POS_HORZ_* flags as one byte. The setter stores any
        ''' byte without checking it.
        ''' </summary>
        Public Property justify() As Byte
            Get
                Return m_byteTextJustify
            End Get
            Set(ByVal value As Byte)
                m_byteTextJustify = value
            End Set
        End Property

        Public Property position() As TextPositionInBoundBlock
            Get
                Return m_eBoundBlockMode
            End Get
            Set(ByVal value As TextPositionInBoundBlock)
                m_eBoundBlockMode = value
            End Set
        End Property

        Public Property stack() As MultiTextStack
            Get
                Return m_eTextStack
            End Get
            Set(ByVal value As MultiTextStack)
                m_eTextStack = value
            End Set
        End Property
        ''' <summary>
        ''' Returns the collection held by this instance rather than a new one, so callers that add
        ''' or remove items change it for later readers.
        ''' </summary>
        Public ReadOnly Property alignStrings() As System.Collections.Specialized.StringCollection
            Get
                Return m_arAlignString
            End Get
        End Property

        ''' <summary>
        ''' Masks the low nibble; a justify of 68 (&amp;H44) gives 4, which is POS_VERT_BELOW.
        ''' </summary>
        Public Function vertical_justify() As Byte
            Return CByte(m_byteTextJustify And &HF)
        End Function

        ''' <summary>
        ''' Keeps the high nibble unshifted, so the result compares directly with the POS_HORZ_*
        ''' constants; 68 gives 64, which is POS_HORZ_RIGHT.
        ''' </summary>
        Public Function horizontal_justify() As Byte
            Return CByte(m_byteTextJustify And &HF0)
        End Function

        ''' <summary>
        ''' Case Else covers TPBB_TL and also any value outside 0 to 8, so an out-of-range position
        ''' still yields the top-left label.
        ''' </summary>
        Public Function GetAlignString() As String
            Dim str As String = String.Empty
            Select Case m_eBoundBlockMode
                Case TextPositionInBoundBlock.TPBB_TC
                    str = My.Resources.Resources.IDS_ALIGN_TC
                Case TextPositionInBoundBlock.TPBB_TR
                    str = My.Resources.Resources.IDS_ALIGN_TR
                Case TextPositionInBoundBlock.TPBB_ML
                    str = My.Resources.Resources.IDS_ALIGN_ML
                Case TextPositionInBoundBlock.TPBB_MC
                    str = My.Resources.Resources.IDS_ALIGN_MC
                Case TextPositionInBoundBlock.TPBB_MR
                    str = My.Resources.Resources.IDS_ALIGN_MR
                Case TextPositionInBoundBlock.TPBB_BL
                    str = My.Resources.Resources.IDS_ALIGN_BL
                Case TextPositionInBoundBlock.TPBB_BC
                    str = My.Resources.Resources.IDS_ALIGN_BC
                Case TextPositionInBoundBlock.TPBB_BR
                    str = My.Resources.Resources.IDS_ALIGN_BR
                Case Else
                    str = My.Resources.Resources.IDS_ALIGN_TL
            End Select
            Return str
        End Function
        ''' <summary>
        ''' This is the inverse of GetAlignString, comparing the whole string against each label. If
        ''' two labels were equal, the first matching Case would win. Any string that matches no
        ''' label maps to TPBB_TL.
        ''' </summary>
        Public Shared Function GetPositionInBoundBlock(ByVal str As String) As TextPositionInBoundBlock
            Dim eMode As TextPositionInBoundBlock = TextPositionInBoundBlock.TPBB_TL
            Select Case (str)
                Case My.Resources.Resources.IDS_ALIGN_TC
                    eMode = TextPositionInBoundBlock.TPBB_TC
                Case My.Resources.Resources.IDS_ALIGN_TR
                    eMode = TextPositionInBoundBlock.TPBB_TR
                Case My.Resources.Resources.IDS_ALIGN_ML
                    eMode = TextPositionInBoundBlock.TPBB_ML
                Case My.Resources.Resources.IDS_ALIGN_MC
                    eMode = TextPositionInBoundBlock.TPBB_MC
                Case My.Resources.Resources.IDS_ALIGN_MR
                    eMode = TextPositionInBoundBlock.TPBB_MR
                Case My.Resources.Resources.IDS_ALIGN_BL
                    eMode = TextPositionInBoundBlock.TPBB_BL
                Case My.Resources.Resources.IDS_ALIGN_BC
                    eMode = TextPositionInBoundBlock.TPBB_BC
                Case My.Resources.Resources.IDS_ALIGN_BR
                    eMode = TextPositionInBoundBlock.TPBB_BR
                Case Else
                    eMode = TextPositionInBoundBlock.TPBB_TL
            End Select
            Return eMode
        End Function
        ''' <summary>
        ''' New instances start with no justify flags set, a middle-center position and vertical
        ''' stacking.
        ''' </summary>
        Private m_byteTextJustify As Byte = 0
        Private m_eBoundBlockMode As TextPositionInBoundBlock = TextPositionInBoundBlock.TPBB_MC
        Private m_eTextStack As MultiTextStack = MultiTextStack.MTS_VERT
        Private m_arAlignString As System.Collections.Specialized.StringCollection
    End Class

End Namespace
