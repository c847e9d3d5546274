/*
 * Declares plain integer enumerations in threes for each record kind: one naming fields, one
 * naming filters and one naming sort orders. No member has an explicit value, so each enum starts
 * at zero and rises by one in declaration order. Each enum ends with a sentinel whose value equals
 * the count of the members above it. Several filter and sort enums hold only that sentinel, which
 * is then zero.
 */
namespace PeachtreeAccounting
{
	#region Enumerations
	
	/// <summary>
	/// Members run from 0 for ARAccountId to 45 for SerializedAssemblyItemCostOfSalesAccountId, so
	/// any code relying on the numeric values depends on this exact order. Inserting or reordering
	/// a member shifts every value after it; adding just before NumFields keeps existing values.
	/// </summary>
	public enum PeachwIEObjDefaultAccountsField
	{
		peachwIEObjDefaultAccountsField_ARAccountId,
		peachwIEObjDefaultAccountsField_SalesAccountId,
		peachwIEObjDefaultAccountsField_ARDiscountAccountId,
		peachwIEObjDefaultAccountsField_SalesTaxAccountId,
		peachwIEObjDefaultAccountsField_FinanceChargeAccountId,
		peachwIEObjDefaultAccountsField_APAccountId,
		peachwIEObjDefaultAccountsField_PurchaseAccountId,
		peachwIEObjDefaultAccountsField_APDiscountAccountId,
		peachwIEObjDefaultAccountsField_StockItemSalesAccountId,
		peachwIEObjDefaultAccountsField_StockItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_StockItemCostOfSalesAccountId,
		peachwIEObjDefaultAccountsField_ItemOnlyItemSalesAccountId,
		peachwIEObjDefaultAccountsField_ItemOnlyItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_ItemOnlyItemCostOfSalesAccountId,
		peachwIEObjDefaultAccountsField_DescriptionOnlyItemSalesAccountId,
		peachwIEObjDefaultAccountsField_DescriptionOnlyItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_DescriptionOnlyItemCostOfSalesAccountId,
		peachwIEObjDefaultAccountsField_ServiceItemSalesAccountId,
		peachwIEObjDefaultAccountsField_ServiceItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_ServiceItemCostOfSalesAccountId,
		peachwIEObjDefaultAccountsField_LaborItemSalesAccountId,
		peachwIEObjDefaultAccountsField_LaborItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_LaborItemCostOfSalesAccountId,
		peachwIEObjDefaultAccountsField_AssemblyItemSalesAccountId,
		peachwIEObjDefaultAccountsField_AssemblyItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_AssemblyItemCostOfSalesAccountId,
		peachwIEObjDefaultAccountsField_ActivityItemSalesAccountId,
		peachwIEObjDefaultAccountsField_ChargeItemSalesAccountId,
		peachwIEObjDefaultAccountsField_FreightAccountId,
		peachwIEObjDefaultAccountsField_RoundingAccountId,
		peachwIEObjDefaultAccountsField_MasterStockItemSalesAccountId,
		peachwIEObjDefaultAccountsField_MasterStockItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_MasterStockItemCostOfSalesAccountId,
		peachwIEObjDefaultAccountsField_SubStockItemSalesAccountId,
		peachwIEObjDefaultAccountsField_SubStockItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_SubStockItemCostOfSalesAccountId,
		/// <summary>
		/// ARCashAccount through PRCashAccount take values 36 to 39, and the serialized item
		/// members after them take 40 to 45.
		/// </summary>
		peachwIEObjDefaultAccountsField_ARCashAccount,
		peachwIEObjDefaultAccountsField_APCashAccount,
		peachwIEObjDefaultAccountsField_GLCashAccount,
		peachwIEObjDefaultAccountsField_PRCashAccount,
		peachwIEObjDefaultAccountsField_SerializedStockItemSalesAccountId,
		peachwIEObjDefaultAccountsField_SerializedStockItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_SerializedStockItemCostOfSalesAccountId,
		peachwIEObjDefaultAccountsField_SerializedAssemblyItemSalesAccountId,
		peachwIEObjDefaultAccountsField_SerializedAssemblyItemInventoryAccountId,
		peachwIEObjDefaultAccountsField_SerializedAssemblyItemCostOfSalesAccountId,
		/// <summary>
		/// A sentinel, not a field: its value, 46, is the number of members above it, so it can
		/// bound a loop or size an array over the field members.
		/// </summary>
		peachwIEObjDefaultAccountsField_NumFields,
	}
	
	/// <summary>
	/// Holds only its sentinel, so NumFilters is 0 and the enum names no filter.
	/// </summary>
	public enum PeachwIEObjDefaultAccountsFilter
	{
		peachwIEObjDefaultAccountsFilter_NumFilters,
	}
	
	/// <summary>
	/// Likewise only a sentinel, so NumSortBy is 0 and no sort order is named.
	/// </summary>
	public enum PeachwIEObjDefaultAccountsSortBy
	{
		peachwIEObjDefaultAccountsSortBy_NumSortBy,
	}
	
	/// <summary>
	/// Field members run from 0 for GLAccountId to 19 for JrnlKeyShadow, so NumFields is 20.
	/// </summary>
	public enum PeachwIEObjElectronicBankingField
	{
		peachwIEObjElectronicBankingField_GLAccountId,
		peachwIEObjElectronicBankingField_GLAccountDescription,
		peachwIEObjElectronicBankingField_TransactionNumber,
		peachwIEObjElectronicBankingField_TransactionType,
		peachwIEObjElectronicBankingField_TransactionCleared,
		peachwIEObjElectronicBankingField_TransactionDate,
		peachwIEObjElectronicBankingField_TransactionDescription,
		peachwIEObjElectronicBankingField_TransactionAmount,
		/// <summary>
		/// TransactionDepositWithdrawalInd, TransactionDepositAmount and TransactionWithdrawlAmount
		/// take 8, 9 and 10.
		/// </summary>
		peachwIEObjElectronicBankingField_TransactionDepositWithdrawalInd,
		peachwIEObjElectronicBankingField_TransactionDepositAmount,
		peachwIEObjElectronicBankingField_TransactionWithdrawlAmount,
		peachwIEObjElectronicBankingField_Reference,
		peachwIEObjElectronicBankingField_Balance,
		peachwIEObjElectronicBankingField_IsElectronic,
		peachwIEObjElectronicBankingField_EBP_FundingAccount,
		/// <summary>
		/// The five JrnlKey members occupy 15 to 19, the last positions before the sentinel.
		/// </summary>
		peachwIEObjElectronicBankingField_JrnlKeyPartner,
		peachwIEObjElectronicBankingField_JrnlKeyTrxNumber,
		peachwIEObjElectronicBankingField_JrnlKeyPeriod,
		peachwIEObjElectronicBankingField_JrnlKeyJornal,
		peachwIEObjElectronicBankingField_JrnlKeyShadow,
		peachwIEObjElectronicBankingField_NumFields,
	}
	
	/// <summary>
	/// ClearedStatus is 0 and TransactionType is 1, so NumFilters is 2. These values are separate
	/// from the field enum, where TransactionType is 3.
	/// </summary>
	public enum PeachwIEObjElectronicBankingFilter
	{
		peachwIEObjElectronicBankingFilter_ClearedStatus,
		peachwIEObjElectronicBankingFilter_TransactionType,
		peachwIEObjElectronicBankingFilter_NumFilters,
	}
	
	/// <summary>
	/// TransactionNumber sorts as 0 and Date as 1, giving NumSortBy 2.
	/// </summary>
	public enum PeachwIEObjElectronicBankingSortBy
	{
		peachwIEObjElectronicBankingSortBy_TransactionNumber,
		peachwIEObjElectronicBankingSortBy_Date,
		peachwIEObjElectronicBankingSortBy_NumSortBy,
	}
	
	/// <summary>
	/// The DMView enums below repeat one layout: a field enum, then filter and sort enums holding
	/// only their zero-valued sentinels. Here ReferenceNumber through TransactionGUID take 0 to 6,
	/// so NumFields is 7.
	/// </summary>
	public enum PeachwIEObjDMView009iField
	{
		peachwIEObjDMView009i_ReferenceNumber,
		peachwIEObjDMView009i_TransactionDate,
		peachwIEObjDMView009i_TransactionType,
		peachwIEObjDMView009i_PrimaryID,
		peachwIEObjDMView009i_TransactionAmount,
		peachwIEObjDMView009i_Message,
		peachwIEObjDMView009i_TransactionGUID,
		peachwIEObjDMView009i_NumFields,
	}
	
	public enum PeachwIEObjDMView009iFilter
	{
		peachwIEObjDMView009i_NumFilters,
	}
	
	public enum PeachwIEObjDMView009iSortBy
	{
		peachwIEObjDMView009i_NumSortBy,
	}
	
	/// <summary>
	/// Same order as DMView009i, except that MaintenanceInfo sits at 4 where that enum has
	/// TransactionAmount; NumFields is also 7.
	/// </summary>
	public enum PeachwIEObjDMView010iField
	{
		peachwIEObjDMView010i_ReferenceNumber,
		peachwIEObjDMView010i_TransactionDate,
		peachwIEObjDMView010i_TransactionType,
		peachwIEObjDMView010i_PrimaryID,
		peachwIEObjDMView010i_MaintenanceInfo,
		peachwIEObjDMView010i_Message,
		peachwIEObjDMView010i_TransactionGUID,
		peachwIEObjDMView010i_NumFields,
	}
	
	public enum PeachwIEObjDMView010iFilter
	{
		peachwIEObjDMView010i_NumFilters,
	}
	
	public enum PeachwIEObjDMView010iSortBy
	{
		peachwIEObjDMView010i_NumSortBy,
	}
	
	/// <summary>
	/// AccountID through Message take 0 to 6, so NumFields is 7; there is no TransactionGUID member
	/// here.
	/// </summary>
	public enum PeachwIEObjDMView011iField
	{
		peachwIEObjDMView011i_AccountID,
		peachwIEObjDMView011i_AccountDesc,
		peachwIEObjDMView011i_AccountBal,
		peachwIEObjDMView011i_AgedReceivBal,
		peachwIEObjDMView011i_DifferenceAmt,
		peachwIEObjDMView011i_ReportInformation,
		peachwIEObjDMView011i_Message,
		peachwIEObjDMView011i_NumFields,
	}
	
	public enum PeachwIEObjDMView011iFilter
	{
		peachwIEObjDMView011i_NumFilters,
	}
	
	public enum PeachwIEObjDMView011iSortBy
	{
		peachwIEObjDMView011i_NumSortBy,
	}
	
	/// <summary>
	/// Same order as DMView011i, with AgedPayablesBal at 3 in place of AgedReceivBal; NumFields is
	/// 7.
	/// </summary>
	public enum PeachwIEObjDMView012iField
	{
		peachwIEObjDMView012i_AccountID,
		peachwIEObjDMView012i_AccountDesc,
		peachwIEObjDMView012i_AccountBal,
		peachwIEObjDMView012i_AgedPayablesBal,
		peachwIEObjDMView012i_DifferenceAmt,
		peachwIEObjDMView012i_ReportInformation,
		peachwIEObjDMView012i_Message,
		peachwIEObjDMView012i_NumFields,
	}
	
	public enum PeachwIEObjDMView012iFilter
	{
		peachwIEObjDMView012i_NumFilters,
	}
	
	public enum PeachwIEObjDMView012iSortBy
	{
		peachwIEObjDMView012i_NumSortBy,
	}
	
	/// <summary>
	/// ItemID is 0 and ItemType 1, the three account members take 2 to 4, Message is 5 and
	/// TransactionGUID is 6, so NumFields is 7.
	/// </summary>
	public enum PeachwIEObjDMView013iField
	{
		peachwIEObjDMView013i_ItemID,
		peachwIEObjDMView013i_ItemType,
		peachwIEObjDMView013i_GLSales_AccountID,
		peachwIEObjDMView013i_GLInventory_AccountID,
		peachwIEObjDMView013i_CostOfSales_AccountID,
		peachwIEObjDMView013i_Message,
		peachwIEObjDMView013i_TransactionGUID,
		peachwIEObjDMView013i_NumFields,
	}
	
	public enum PeachwIEObjDMView013iFilter
	{
		peachwIEObjDMView013i_NumFilters,
	}
	
	public enum PeachwIEObjDMView013iSortBy
	{
		peachwIEObjDMView013i_NumSortBy,
	}
	
	/// <summary>
	/// Five members, with TransactionGUID at 3 placed before Message at 4, so NumFields is 5.
	/// </summary>
	public enum PeachwIEObjDMView014iField
	{
		peachwIEObjDMView014i_AccountID,
		peachwIEObjDMView014i_AccountDesc,
		peachwIEObjDMView014i_UnreconciledPeriods,
		peachwIEObjDMView014i_TransactionGUID,
		peachwIEObjDMView014i_Message,
		peachwIEObjDMView014i_NumFields,
	}
	
	public enum PeachwIEObjDMView014iFilter
	{
		peachwIEObjDMView014i_NumFilters,
	}
	
	public enum PeachwIEObjDMView014iSortBy
	{
		peachwIEObjDMView014i_NumSortBy,
	}
	
	/// <summary>
	/// Six members, from PurchaseNo at 0 to TransactionGUID at 5, give NumFields 6.
	/// </summary>
	public enum PeachwIEObjDMView015iField
	{
		peachwIEObjDMView015i_PurchaseNo,
		peachwIEObjDMView015i_TransactionDate,
		peachwIEObjDMView015i_VendorID,
		peachwIEObjDMView015i_TransactionAmount,
		peachwIEObjDMView015i_Message,
		peachwIEObjDMView015i_TransactionGUID,
		peachwIEObjDMView015i_NumFields,
	}
	
	public enum PeachwIEObjDMView015iFilter
	{
		peachwIEObjDMView015i_NumFilters,
	}
	
	/// <summary>
	/// As with every DMView enum above, the filter and sort enums here hold only the sentinel, so
	/// NumFilters and NumSortBy are both 0.
	/// </summary>
	public enum PeachwIEObjDMView015iSortBy
	{
		peachwIEObjDMView015i_NumSortBy,
	}
	
	#endregion
}
