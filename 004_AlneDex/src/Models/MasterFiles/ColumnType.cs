/*
 * Kinds of value a master-file table column can hold, from plain text and numbers to money, dates,
 * quantities and enumerations.
 */
using AlneDex.Classes;
using AlneDex.Models.Columns;
using AlneDex.Models.RestrictionAttributes;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
using System;
using System.ComponentModel.DataAnnotations;

namespace AlneDex.Models.MasterFiles
{
    public enum ColumnType
    {
        String,
        Number,
        Money,
        Boolean,
        Enumeration,
        Date,
        Quantity
    }
}
