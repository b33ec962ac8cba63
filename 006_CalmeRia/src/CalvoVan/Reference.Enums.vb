Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

Namespace CalvoVan
    
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="Enums", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
        "Conversions")>  _
    Partial Public Class Enums
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The class is a data contract holding only nested enumerations and declares no data
        ''' members of its own. This field keeps whatever elements arrive in a message for this
        ''' contract that the class does not declare, so re-sending the object writes them back
        ''' unchanged. NonSerialized keeps it out of formatter-based serialization, which the
        ''' Serializable attribute would otherwise include; only the DataContractSerializer fills
        ''' and uses it, through ExtensionData.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Raised only through RaisePropertyChanged below; subscribers receive the sender and the
        ''' name passed to that method.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The DataContractSerializer assigns this property while reading unknown members and reads
        ''' it back while writing. The property only stores and returns the reference, so two
        ''' objects given the same ExtensionDataObject share it.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                ' Returns Nothing until the serializer or a caller assigns a value.
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' Copies the implicit PropertyChangedEvent backing delegate into a local before the test.
        ''' If the last handler is removed on another thread between the check and the call, the
        ''' local still points at the old list, so the invoke cannot hit Nothing. With no
        ''' subscribers the method does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
        
        ''' <summary>
        ''' The contract name qualifies the enum with its enclosing class, so the wire type is
        ''' "Enums.AccountSubTypeEnum" in the class's namespace. EnumMember is given no Value, so
        ''' each member travels as its name, not its number. Renaming a member therefore changes
        ''' what is sent and which incoming text is accepted, while renumbering does not. Undefined
        ''' is 0, so a field of this type that is never assigned reads and serializes as Undefined.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.AccountSubTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum AccountSubTypeEnum
            
            ''' <summary>
            ''' Zero is the default of any field of this type, so an unset account sub type becomes
            ''' Undefined and not a real sub type.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Undefined = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            AccountsPayable = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            AccountsReceivable = 2
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Checking = 3
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            CreditCard = 4
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Inventory = 5
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherCurrentAssets = 6
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherCurrentLiabilities = 7
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherFixedAssets = 8
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherLongTermAssets = 9
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherLongTermLiabilities = 10
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherMiscellaneousExpense = 11
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherMiscellaneousIncome = 12
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherMiscellaneousServiceCost = 13
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherPrimaryIncome = 14
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OwnersEquity = 15
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SuppliesMaterials = 16
            
            ''' <summary>
            ''' Values run without gaps from 0 to 17; a new member needs its own EnumMember
            ''' attribute, or the DataContractSerializer will not accept that value when writing.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SuppliesMaterialsCogs = 17
        End Enum
        
        ''' <summary>
        ''' Unlike AccountSubTypeEnum, Undefined here is 999 and not 0. A field of this type that is
        ''' never assigned therefore holds 0, which is Bank. For example, a new object whose account
        ''' type is left alone serializes as "Bank", not "Undefined". Code that needs "unknown" must
        ''' set Undefined explicitly.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.AccountTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum AccountTypeEnum
            
            ''' <summary>
            ''' Bank is the value a new, unassigned field of this type holds, because it is 0.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Bank = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            AccountsReceivable = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherCurrentAsset = 2
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            FixedAsset = 3
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherAsset = 4
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            AccountsPayable = 5
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            CreditCard = 6
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherCurrentLiability = 7
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            LongTermLiability = 8
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Equity = 9
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Income = 10
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            CostofGoodsSold = 11
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Expense = 12
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherIncome = 13
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherExpense = 14
            
            ''' <summary>
            ''' NonPosting is 15 and the next member jumps to 999, so a number cast from 16 to 998
            ''' names no member and cannot be written by the DataContractSerializer.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            NonPosting = 15
            
            ''' <summary>
            ''' Chosen far from the 0 to 15 run; because members travel by name, the number only
            ''' matters to code that casts integers to this type.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Undefined = 999
        End Enum
        
        ''' <summary>
        ''' Only two members; a new, unassigned field of this type holds 0 and so reads as Check.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.BillPaymentTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum BillPaymentTypeEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Check = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            CreditCard = 1
        End Enum
        
        ''' <summary>
        ''' Deleted is 0, so a status field that is never assigned reads and serializes as Deleted.
        ''' Code building a new object must set the status it means before sending, or the receiver
        ''' sees a deleted record.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.EntityStatusEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum EntityStatusEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Deleted = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Voided = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Draft = 2
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Pending = 3
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            InTransit = 4
            
            ''' <summary>
            ''' Synchronized and SyncError sit after the in-flight states; since the wire carries
            ''' names, comparisons by number such as greater-than only hold inside this process.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Synchronized = 5
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SyncError = 6
        End Enum
        
        ''' <summary>
        ''' Customer is 0 and is therefore the value of any unassigned field of this type.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.EntityTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum EntityTypeEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Customer = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Employee = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Job = 2
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Other = 3
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Vendor = 4
        End Enum
        
        ''' <summary>
        ''' Three alternatives numbered 0 to 2; an unassigned field of this type holds
        ''' PriceLevelRef.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.ItemChoiceType", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum ItemChoiceType
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            PriceLevelRef = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            RatePercent = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            UnitPrice = 2
        End Enum
        
        ''' <summary>
        ''' Thirteen members numbered 0 to 12 with no gaps; an unassigned field of this type holds
        ''' Assembly.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.ItemTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum ItemTypeEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Assembly = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Category = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            FixedAsset = 2
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Group = 3
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Inventory = 4
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            NonInventory = 5
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            OtherCharge = 6
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Payment = 7
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Service = 8
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Subtotal = 9
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Discount = 10
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Tax = 11
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            TaxGroup = 12
        End Enum
        
        ''' <summary>
        ''' Five members numbered 0 to 4; an unassigned field of this type holds DayOfMonthDue.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.ItemsChoiceType", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum ItemsChoiceType
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DayOfMonthDue = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DiscountDayOfMonth = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DiscountDays = 2
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DueDays = 3
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DueNextMonthDays = 4
        End Enum
        
        ''' <summary>
        ''' Fifteen members numbered 0 to 14. An unassigned field of this type holds
        ''' PaymentLineDetail, so a line built without setting its detail type is sent as a payment
        ''' line.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.LineDetailTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum LineDetailTypeEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            PaymentLineDetail = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DiscountLineDetail = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            TaxLineDetail = 2
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SalesItemLineDetail = 3
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            ItemBasedExpenseLineDetail = 4
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            AccountBasedExpenseLineDetail = 5
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DepositLineDetail = 6
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            PurchaseOrderItemLineDetail = 7
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            ItemReceiptLineDetail = 8
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            JournalEntryLineDetail = 9
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            GroupLineDetail = 10
            
            ''' <summary>
            ''' DescriptionOnly is the one member whose name lacks the LineDetail suffix; the name
            ''' is what is sent, so it must stay exactly as written.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DescriptionOnly = 11
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SubTotalLineDetail = 12
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SalesOrderItemLineDetail = 13
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            TDSLineDetail = 14
        End Enum
        
        ''' <summary>
        ''' Credit is 0, so a posting type field that is never assigned reads as Credit, not Debit.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.PostingTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum PostingTypeEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Credit = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Debit = 1
        End Enum
        
        ''' <summary>
        ''' NotSet is 0, so here the default of an unassigned field does name the unset state,
        ''' unlike AccountTypeEnum or EntityStatusEnum.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.PrintStatusEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum PrintStatusEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            NotSet = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            NeedToPrint = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            PrintComplete = 2
        End Enum
        
        ''' <summary>
        ''' DateDriven is 0 and is the value of an unassigned field of this type.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.SalesTermTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum SalesTermTypeEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            DateDriven = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Standard = 1
        End Enum
        
        ''' <summary>
        ''' The members reuse the numbers of the same-named members of TxnTypeEnum: CreditMemo 9,
        ''' Estimate 14, Invoice 17, SalesReceipt 28, Undefined 38. Casting between the two types
        ''' through their integers keeps the meaning for these five. For example,
        ''' CType(TxnTypeEnum.Invoice, Integer) is 17, and 17 cast to this type is Invoice. No
        ''' member is 0, so a field of this type that is never assigned holds a value without a
        ''' member name. It must be given a named value before serializing, because the
        ''' DataContractSerializer only writes values that carry EnumMember.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.SalesTransactionTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum SalesTransactionTypeEnum
            
            ''' <summary>
            ''' Listed first but numbered 38; the order of declaration has no effect on values or on
            ''' the names sent.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Undefined = 38
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            CreditMemo = 9
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Estimate = 14
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Invoice = 17
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SalesReceipt = 28
        End Enum
        
        ''' <summary>
        ''' Members are numbered 0 to 38 with no gaps, in the order declared. The numbers shared
        ''' with SalesTransactionTypeEnum must stay equal if either enum changes, or the integer
        ''' casts described there stop matching. An unassigned field of this type holds
        ''' APCreditCard.
        ''' </summary>
        <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
         System.Runtime.Serialization.DataContractAttribute(Name:="Enums.TxnTypeEnum", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
            "Conversions")>  _
        Public Enum TxnTypeEnum
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            APCreditCard = 0
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            ARRefundCreditCard = 1
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Bill = 2
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            BillPaymentCheck = 3
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            BuildAssembly = 4
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            CarryOver = 5
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            CashPurchase = 6
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Charge = 7
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Check = 8
            
            ''' <summary>
            ''' Number 9 matches SalesTransactionTypeEnum.CreditMemo.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            CreditMemo = 9
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Deposit = 10
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            EFPLiabilityCheck = 11
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            EFTBillPayment = 12
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            EFTRefund = 13
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Estimate = 14
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            InventoryAdjustment = 15
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            InventoryTransfer = 16
            
            ''' <summary>
            ''' Number 17 matches SalesTransactionTypeEnum.Invoice.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Invoice = 17
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            ItemReceipt = 18
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            JournalEntry = 19
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            LiabilityAdjustment = 20
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Paycheck = 21
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            PayrollLiabilityCheck = 22
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            PurchaseOrder = 23
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            PriorPayment = 24
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            ReceivePayment = 25
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            RefundCheck = 26
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SalesOrder = 27
            
            ''' <summary>
            ''' Number 28 matches SalesTransactionTypeEnum.SalesReceipt.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SalesReceipt = 28
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            SalesTaxPaymentCheck = 29
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Transfer = 30
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            TimeActivity = 31
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            VendorCredit = 32
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            YTDAdjustment = 33
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            ChargeCredit = 34
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Payment = 35
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            ReimburseCharge = 36
            
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            StatementCharge = 37
            
            ''' <summary>
            ''' Last and highest member; 38 matches SalesTransactionTypeEnum.Undefined.
            ''' </summary>
            <System.Runtime.Serialization.EnumMemberAttribute()>  _
            Undefined = 38
        End Enum
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOReferenceType", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
        "Conversions")>  _
    Partial Public Class QBOReferenceType
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The class carries a reference to another record as two optional strings, Value and name,
        ''' both sent under those exact member names. The field holds elements of an incoming
        ''' message that the contract does not declare, so they come back out on the next send;
        ''' NonSerialized keeps it out of formatter-based serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' OptionalField lets formatter-based deserialization succeed when the stream lacks this
        ''' field, leaving it Nothing. An absent element in a data contract message also leaves it
        ''' Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private ValueField As String
        
        ''' <summary>
        ''' Lowercase on purpose in effect: the DataMember on the name property has no Name
        ''' argument, so the wire element is "name" and must match the other side's casing exactly.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private nameField As String
        
        ''' <summary>
        ''' Raised only through RaisePropertyChanged, from the Value and name setters when they
        ''' store a different reference.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Filled by the DataContractSerializer with unknown members while reading and written back
        ''' out while writing; the property only holds the reference.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' With no Name or IsRequired argument, the member is sent as "Value" and a message without
        ''' it deserializes to Nothing rather than failing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property Value() As String
            Get
                Return Me.ValueField
            End Get
            Set
                ' ReferenceEquals compares string instances, not text. Assigning a distinct string
                ' with the same characters stores it and raises the event anyway. Assigning the
                ' same instance, or Nothing when the field is already Nothing, does neither.
                If (Object.ReferenceEquals(Me.ValueField, value) <> true) Then
                    Me.ValueField = value
                    Me.RaisePropertyChanged("Value")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' The property name becomes the wire element "name", in lowercase; renaming the property
        ''' would change what is sent.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property name() As String
            Get
                Return Me.nameField
            End Get
            Set
                ' Same instance test as Value: equal text in a different string object still
                ' counts as a change and raises "name".
                If (Object.ReferenceEquals(Me.nameField, value) <> true) Then
                    Me.nameField = value
                    Me.RaisePropertyChanged("name")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Takes a local copy of the backing delegate before testing it, so a handler removed on
        ''' another thread between the check and the call cannot leave a Nothing to invoke. It does
        ''' nothing when no one has subscribed.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
    '''<remarks/>
    <System.SerializableAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.Runtime.Serialization.DataContractAttribute(Name:="QBOTxnTaxDetail", [Namespace]:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPP"& _ 
        "Conversions")>  _
    Partial Public Class QBOTxnTaxDetail
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The class groups a transaction's tax lines, a total and a reference to a tax code.
        ''' Setters raise PropertyChanged only when the stored value changes, by reference for the
        ''' list and the reference, and by value for the decimal. The field keeps undeclared
        ''' incoming elements for re-sending; NonSerialized keeps it out of formatter-based
        ''' serialization.
        ''' </summary>
        <System.NonSerializedAttribute()>  _
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject
        
        ''' <summary>
        ''' Stays Nothing, not an empty list, when the message omits the element or no caller
        ''' assigns it, so readers must check for Nothing before iterating.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TaxLineField As System.Collections.Generic.List(Of QBOLine)
        
        ''' <summary>
        ''' A Decimal cannot be Nothing, so an omitted TotalTax deserializes to 0, the same as an
        ''' explicit zero.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TotalTaxField As Decimal
        
        ''' <summary>
        ''' Nothing until assigned; it points to a QBOReferenceType instance rather than copying its
        ''' strings.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>  _
        Private TxnTaxCodeRefField As QBOReferenceType
        
        ''' <summary>
        ''' Raised only through RaisePropertyChanged, by the three setters below.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The DataContractSerializer fills and reads this property; the class itself never
        ''' inspects it.
        ''' </summary>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set
                Me.extensionDataField = value
            End Set
        End Property
        
        ''' <summary>
        ''' The event reflects only replacement of the whole list. Adding, removing or editing items
        ''' in the current list raises nothing here, because the setter runs only on assignment and
        ''' List(Of T) sends no notifications.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TaxLine() As System.Collections.Generic.List(Of QBOLine)
            Get
                Return Me.TaxLineField
            End Get
            Set
                ' Assigning the list that is already stored raises nothing. A new list with
                ' identical contents is a different reference, so it is stored and "TaxLine" is
                ' raised.
                If (Object.ReferenceEquals(Me.TaxLineField, value) <> true) Then
                    Me.TaxLineField = value
                    Me.RaisePropertyChanged("TaxLine")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Compared by value, unlike the reference-typed members, so assigning an equal amount
        ''' raises nothing.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TotalTax() As Decimal
            Get
                Return Me.TotalTaxField
            End Get
            Set
                ' Decimal.Equals ignores scale. If the field holds 1.50 and 1.5 is assigned,
                ' Equals returns True, so the assignment is skipped and the field keeps 1.50 with
                ' its two decimal places. Only a different amount, such as 1.51, is stored and
                ' raises "TotalTax".
                If (Me.TotalTaxField.Equals(value) <> true) Then
                    Me.TotalTaxField = value
                    Me.RaisePropertyChanged("TotalTax")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Holds the tax code as a shared QBOReferenceType. Changes to that object's Value or name
        ''' raise PropertyChanged on the referenced object, not on this one.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>  _
        Public Property TxnTaxCodeRef() As QBOReferenceType
            Get
                Return Me.TxnTaxCodeRefField
            End Get
            Set
                ' Compared by instance. Assigning a new QBOReferenceType with the same Value and
                ' name still counts as a change and raises "TxnTaxCodeRef".
                If (Object.ReferenceEquals(Me.TxnTaxCodeRefField, value) <> true) Then
                    Me.TxnTaxCodeRefField = value
                    Me.RaisePropertyChanged("TxnTaxCodeRef")
                End If
            End Set
        End Property
        
        ''' <summary>
        ''' Copies the backing delegate into a local before testing and invoking it, so a concurrent
        ''' unsubscribe cannot leave a Nothing to call. It does nothing when there are no handlers.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            Dim propertyChanged As System.ComponentModel.PropertyChangedEventHandler = Me.PropertyChangedEvent
            If (Not (propertyChanged) Is Nothing) Then
                propertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
            End If
        End Sub
    End Class
    
End Namespace
