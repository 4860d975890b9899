Namespace My.Resources

    '''<summary>
    '''  一個強型別的資源類別，用於尋找當地語系化的字串等等。
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  傳回這個類別使用的快取的 ResourceManager 執行個體。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("_7065D_Simulated.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  為所有資源查閱覆寫目前執行緒的 CurrentUICulture 屬性，
        '''  方法是使用這個強型別資源類別。
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Computer() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Computer", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property DoctorH() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("DoctorH", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property I_7065D() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("I_7065D", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Black_Level_Switch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Black_Level_Switch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Black_Vertical_Switch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Black_Vertical_Switch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Blue_Level_Switch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Blue_Level_Switch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Blue_Vertical_Switch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Blue_Vertical_Switch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Brown_Level_Switch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Brown_Level_Switch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Brown_Vertical_Switch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Brown_Vertical_Switch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Green_Level_RS485() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Green_Level_RS485", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Green_Vertical_RS485() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Green_Vertical_RS485", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Red_Level_Switch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Red_Level_Switch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Red_Vertical_Power() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Red_Vertical_Power", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Yellow_Level_RS485() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Yellow_Level_RS485", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Line_Yellow_Vertical_RS485() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Line_Yellow_Vertical_RS485", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property PhotoElectric__Switch() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("PhotoElectric__Switch", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Power() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Power", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Signal_Back() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Signal_Back", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property Signal_Red() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Signal_Red", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 System.IO.UnmanagedMemoryStream 的資源。
        '''</summary>
        Friend ReadOnly Property TriggerClose() As System.IO.UnmanagedMemoryStream
            Get
                Return ResourceManager.GetStream("TriggerClose", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (圖示) 的 System.Drawing.Icon。
        '''</summary>
        Friend ReadOnly Property twitter_bot() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("twitter_bot", resourceCulture)
                Return CType(obj,System.Drawing.Icon)
            End Get
        End Property

        '''<summary>
        '''  查詢類似 (物件) 的 System.Drawing.Bitmap。
        '''</summary>
        Friend ReadOnly Property USB_RS485() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("USB_RS485", resourceCulture)
                Return CType(obj,System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
