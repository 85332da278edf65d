Option Strict On
Option Explicit On


Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Class TalvoZo

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("TalvoZo.TalvoZo", GetType(TalvoZo).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Barcode Printing error (E1) occured. Please try again later.
        '''</summary>
        Friend Shared ReadOnly Property BarcodePrintingError() As String
            Get
                Return ResourceManager.GetString("BarcodePrintingError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to File sharing was not switched on. Go to Control Panel, Network and Internet,  Network and sharing center. Advanced Sharing - Choose File and printer sharing and switch on.
        '''</summary>
        Friend Shared ReadOnly Property checkFileSharing() As String
            Get
                Return ResourceManager.GetString("checkFileSharing", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Please check Your Logical Device Name in Hardware Settings. If Applicable click Assign and Apply buttons in Configuration of POS Hardware in Settings.
        '''</summary>
        Friend Shared ReadOnly Property CheckLDN() As String
            Get
                Return ResourceManager.GetString("CheckLDN", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Configuration File Not Found. Type IxrinixPrint.exe.config and press Enter.
        '''</summary>
        Friend Shared ReadOnly Property ConfigError() As String
            Get
                Return ResourceManager.GetString("ConfigError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OposCommon.Shared.StatusException: Failed to claim the device: Failed..
        '''</summary>
        Friend Shared ReadOnly Property DeviceClaim() As String
            Get
                Return ResourceManager.GetString("DeviceClaim", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unable to print now due to some technical error. Please wait.
        '''</summary>
        Friend Shared ReadOnly Property DeviceOffline() As String
            Get
                Return ResourceManager.GetString("DeviceOffline", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Cash Drawer Error.
        '''</summary>
        Friend Shared ReadOnly Property ErrorCashDrawer() As String
            Get
                Return ResourceManager.GetString("ErrorCashDrawer", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Access to path is denied..
        '''</summary>
        Friend Shared ReadOnly Property FileAccessrights() As String
            Get
                Return ResourceManager.GetString("FileAccessrights", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to POS printing file deleted..
        '''</summary>
        Friend Shared ReadOnly Property FileDeleted() As String
            Get
                Return ResourceManager.GetString("FileDeleted", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Could not find file.
        '''</summary>
        Friend Shared ReadOnly Property FileNotFound() As String
            Get
                Return ResourceManager.GetString("FileNotFound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Barcode printing does not support this format.
        '''</summary>
        Friend Shared ReadOnly Property NoBarcodePrint() As String
            Get
                Return ResourceManager.GetString("NoBarcodePrint", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No Barcode Printer Found in Hardware Settings. Exit Retail Plus, Login again, Hardware Settings - Configuration of POS Hardware - Make Another for Barcode Printer. Try Again.
        '''</summary>
        Friend Shared ReadOnly Property NoBarcodePrinter() As String
            Get
                Return ResourceManager.GetString("NoBarcodePrinter", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to OposCommon.Shared.NoServiceObjectsException.
        '''</summary>
        Friend Shared ReadOnly Property NoDevicefound() As String
            Get
                Return ResourceManager.GetString("NoDevicefound", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Error Requires Paper Change!!.
        '''</summary>
        Friend Shared ReadOnly Property PaperEnd() As String
            Get
                Return ResourceManager.GetString("PaperEnd", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to There is no such device.
        '''</summary>
        Friend Shared ReadOnly Property PleaseCheckDeviceName() As String
            Get
                Return ResourceManager.GetString("PleaseCheckDeviceName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to POS for .Net missing.
        '''</summary>
        Friend Shared ReadOnly Property POSForNetMissing() As String
            Get
                Return ResourceManager.GetString("POSForNetMissing", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Printer Offline or Power Off.
        '''</summary>
        Friend Shared ReadOnly Property PowerOff() As String
            Get
                Return ResourceManager.GetString("PowerOff", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Printer Offline or Not Enable  Unplug and Plug again.
        '''</summary>
        Friend Shared ReadOnly Property PrintenotEnable() As String
            Get
                Return ResourceManager.GetString("PrintenotEnable", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Printer is in busy condition..
        '''</summary>
        Friend Shared ReadOnly Property PrinterBusy() As String
            Get
                Return ResourceManager.GetString("PrinterBusy", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Printer Check Health Error.
        '''</summary>
        Friend Shared ReadOnly Property PrinterCheckHealth() As String
            Get
                Return ResourceManager.GetString("PrinterCheckHealth", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unable to Connect to Port.
        '''</summary>
        Friend Shared ReadOnly Property PrinterPortProblem() As String
            Get
                Return ResourceManager.GetString("PrinterPortProblem", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Print Failure.
        '''</summary>
        Friend Shared ReadOnly Property PrintFailure() As String
            Get
                Return ResourceManager.GetString("PrintFailure", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to POS Printing Exception.
        '''</summary>
        Friend Shared ReadOnly Property PrintingError() As String
            Get
                Return ResourceManager.GetString("PrintingError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Time expired.
        '''</summary>
        Friend Shared ReadOnly Property Timeout() As String
            Get
                Return ResourceManager.GetString("Timeout", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Unable to Print. now due to Some Technical Error :.
        '''</summary>
        Friend Shared ReadOnly Property UnableToPrint() As String
            Get
                Return ResourceManager.GetString("UnableToPrint", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
