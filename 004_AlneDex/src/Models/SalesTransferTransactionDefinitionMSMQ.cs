/*
 * Copies one of three incoming transaction request shapes into a single flat, serializable record,
 * upper-casing identifier strings along the way. Each constructor fills only the properties its
 * source type carries and leaves the rest at their defaults. For example, a record built from
 * MOTransactionDefinition has MoID and Bin set but a null ItemID. CompanyName, UserID and
 * EncryptedPassword are set by no constructor, so the caller must assign them after construction.
 */
using DordeDex;
using static DordeDex.MI_IAPI;
using System;
using System.Collections.Generic;
using System.ComponentModel.DataAnnotations;
using System.Web;

namespace AlneDex.Models
{
    [Serializable]
    public class SalesTransferTransactionDefinitionMSMQ
    {
        /// <summary>
        /// The parameterless constructor lets a serializer create an empty instance and then assign
        /// the properties one by one.
        /// </summary>
        public SalesTransferTransactionDefinitionMSMQ() { }

        public SalesTransferTransactionDefinitionMSMQ(SalesTransferTransactionDefinition salesTransferTxn)
        {
            // Identifier strings are upper-cased with the current culture, so "ab12" becomes
            // "AB12". A null stays null instead of throwing. Quantity, dates, flags and Comment
            // are copied unchanged.
            this.ItemID = salesTransferTxn.ItemID != null ? (salesTransferTxn.ItemID.ToUpper()) : null;
            this.Quantity = salesTransferTxn.Quantity;
            this.TransactionDate = salesTransferTxn.TransactionDate;
            this.LocationID = salesTransferTxn.LocationID != null ? (salesTransferTxn.LocationID.ToUpper()) : null;
            this.Reverse = salesTransferTxn.Reverse;
            this.Comment = salesTransferTxn.Comment;
            this.JobID = salesTransferTxn.JobID != null ? (salesTransferTxn.JobID.ToUpper()) : null;
            this.BinNo = salesTransferTxn.BinNo != null ? (salesTransferTxn.BinNo.ToUpper()) : null;
            this.SalesItem = salesTransferTxn.SalesItem != null ? (salesTransferTxn.SalesItem.ToUpper()) : null;
            this.SalesLocation = salesTransferTxn.SalesLocation != null ? (salesTransferTxn.SalesLocation.ToUpper()) : null;
            this.ABuild = salesTransferTxn.ABuild;
            // Only the list reference is assigned, so this record and the source share the same
            // serial/lot list object, and a change through one is seen through the other.
            this.SLTList = salesTransferTxn.SerialLotList;
        }

        public SalesTransferTransactionDefinitionMSMQ(TranferWOTD salesTransferTxn)
        {
            // WoLine is an int and is copied as is. ItemID, LocationID, JobID, SalesItem and
            // SalesLocation stay null for this source.
            this.WoID = salesTransferTxn.WoID != null ? (salesTransferTxn.WoID.ToUpper()) : null;
            this.WoLine = salesTransferTxn.WoLine;
            this.Quantity = salesTransferTxn.Quantity;
            this.TransactionDate = salesTransferTxn.TransactionDate;
            this.Reverse = salesTransferTxn.Reverse;
            this.Comment = salesTransferTxn.Comment;
            this.BinNo = salesTransferTxn.BinNo != null ? (salesTransferTxn.BinNo.ToUpper()) : null;
            this.ABuild = salesTransferTxn.ABuild;
            this.SLTList = salesTransferTxn.SerialLotList;
        }

        public SalesTransferTransactionDefinitionMSMQ(MOTransactionDefinition salesTransferTxn)
        {
            // This source fills Bin rather than BinNo, so consumers must read the property that
            // matches the constructor that was used.
            this.MoID = salesTransferTxn.MoID != null ? (salesTransferTxn.MoID.ToUpper()) : null;
            this.Bin = salesTransferTxn.Bin != null ? (salesTransferTxn.Bin.ToUpper()) : null;
            this.Quantity = salesTransferTxn.Quantity;
            this.TransactionDate = salesTransferTxn.TransactionDate;
            this.Reverse = salesTransferTxn.Reverse;
            this.Comment = salesTransferTxn.Comment;
            this.SalesItem = salesTransferTxn.SalesItem != null ? (salesTransferTxn.SalesItem.ToUpper()) : null;
            this.SalesLocation = salesTransferTxn.SalesLocation != null ? (salesTransferTxn.SalesLocation.ToUpper()) : null;
            this.ABuild = salesTransferTxn.ABuild;
            this.SLTList = salesTransferTxn.SerialLotList;

        }

        public string ItemID { get; set; }
        public string LocationID { get; set; }
        public string JobID { get; set; }

        public string WoID { get; set; }

        public int WoLine { get; set; }

        public string MoID { get; set; }

        public string Bin { get; set; }

        /// <summary>
        /// Quantity is a non-nullable decimal and always holds a value, so [Required] is satisfied
        /// even by 0 whenever DataAnnotations validation runs.
        /// </summary>
        [Required]
        public decimal Quantity { get; set; }

        [Required]
        public DateTime TransactionDate { get; set; }

        public Boolean Reverse { get; set; }

        public string Comment { get; set; }

        public string BinNo { get; set; }

        [Required]
        public string SalesItem { get; set; }

        public string SalesLocation { get; set; }

        [Required]
        public Autobuild ABuild { get; set; }

        public List<SLTInfo> SLTList { get; set; }

        public string CompanyName { get; set; }
        public string UserID { get; set; }
        public string EncryptedPassword { get; set; }


    }
}
