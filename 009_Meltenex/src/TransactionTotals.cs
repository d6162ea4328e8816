/*
 * Holds the totals and identifiers of one transaction in public fields with no logic; the empty
 * constructor leaves every field at its default.
 */
using System;
public sealed class TransactionTotals
{
    public string ReferenceCode;
    public long ContractId;
    public decimal Amount;
    public int Count;
    public decimal TaxAmount;
    public decimal DiscountAmount;
    public decimal TotalAmount;
    public long Sequence;
    public string Label;
    public long Revision;
    public int Flags;
    public TransactionTotals()
    {
    }
}
