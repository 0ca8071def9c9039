Option Strict On
Option Explicit On

Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Language

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("PrinoZa.Language", GetType(Language).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property msgAddressCorrected() As String
            Get
                Return ResourceManager.GetString("msgAddressCorrected")
            End Get
        End Property

        Friend ReadOnly Property msgEndGroupL() As String
            Get
                Return ResourceManager.GetString("msgEndGroupL")
            End Get
        End Property

        Friend ReadOnly Property msgEndGroupR() As String
            Get
                Return ResourceManager.GetString("msgEndGroupR")
            End Get
        End Property

        Friend ReadOnly Property msgExistingRecord() As String
            Get
                Return ResourceManager.GetString("msgExistingRecord")
            End Get
        End Property

        Friend ReadOnly Property msgFillIn() As String
            Get
                Return ResourceManager.GetString("msgFillIn")
            End Get
        End Property

        Friend ReadOnly Property msgIDTaken() As String
            Get
                Return ResourceManager.GetString("msgIDTaken")
            End Get
        End Property

        Friend ReadOnly Property msgInvalidDOB() As String
            Get
                Return ResourceManager.GetString("msgInvalidDOB")
            End Get
        End Property

        Friend ReadOnly Property msgIs() As String
            Get
                Return ResourceManager.GetString("msgIs")
            End Get
        End Property

        Friend ReadOnly Property msgPleaseSelAct() As String
            Get
                Return ResourceManager.GetString("msgPleaseSelAct")
            End Get
        End Property

        Friend ReadOnly Property msgPleaseSelType() As String
            Get
                Return ResourceManager.GetString("msgPleaseSelType")
            End Get
        End Property

        Friend ReadOnly Property msgSaveBalOf() As String
            Get
                Return ResourceManager.GetString("msgSaveBalOf")
            End Get
        End Property

        Friend ReadOnly Property msgSaveQtyOf() As String
            Get
                Return ResourceManager.GetString("msgSaveQtyOf")
            End Get
        End Property

        Friend ReadOnly Property msgSaving() As String
            Get
                Return ResourceManager.GetString("msgSaving")
            End Get
        End Property

        Friend ReadOnly Property msgServiceError() As String
            Get
                Return ResourceManager.GetString("msgServiceError")
            End Get
        End Property

        Friend ReadOnly Property msgStartGroupL() As String
            Get
                Return ResourceManager.GetString("msgStartGroupL")
            End Get
        End Property

        Friend ReadOnly Property msgStartGroupR() As String
            Get
                Return ResourceManager.GetString("msgStartGroupR")
            End Get
        End Property

    End Module
End Namespace
