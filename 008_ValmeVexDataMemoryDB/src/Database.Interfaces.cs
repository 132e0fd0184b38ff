/*
 * Declares the public database contract and an internal interface that exposes only memory
 * information. The public side covers an instance id, a SELECT entry point for building queries,
 * adding and looking up tables, listing table names, and memory reclaim thresholds with a warning
 * event.
 */
using System;
using System.Collections.Generic;
using System.Timers;

using ValmeVex.Diagnostics;

namespace ValmeVex.Data.MemoryDB
{
    public interface IDatabase
    {
        event Database.AboveThresholdWarningEventHandler AboveThresholdWarning;

        string InstanceId { get; }

        ISELECT SELECT { get; }

        Int64 GetMemInfo();

        ITable AddTable (string tableName, string[] columnNames, Type[] columnTypes);
        ITable GetTable(string tableName);

        List<string> TableNames();

        void SetMemoryReclaimThreshold(Int64 percentage);
        void SetMaxMemoryReclaimThreshold(Int64 percentage);
    }

    internal interface IDatabaseInternals
    {
        Int64 GetMemInfo();
    }
}
