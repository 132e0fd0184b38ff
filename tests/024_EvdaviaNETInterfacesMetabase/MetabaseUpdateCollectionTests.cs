using System;
using Evdavia.NET.Interfaces.Metabase;
using Xunit;

public class MetabaseUpdateCollectionTests
{
    class Update : IMetabaseUpdate
    {
        public string Version { get; set; }
        public string UpdateScript { get; set; }
        public string RelevantOEMKey { get; set; }
    }

    [Fact]
    public void Collection_IsKeyedByVersionAndRejectsRepeats()
    {
        var updates = new MetabaseUpdateCollection();
        updates.Add(new Update { Version = "8.0.1", UpdateScript = "a" });
        updates.Add(new Update { Version = "8.0.2", UpdateScript = "b" });
        Assert.Equal("b", updates["8.0.2"].UpdateScript);
        Assert.Throws<ArgumentException>(() => updates.Add(new Update { Version = "8.0.1" }));
        Assert.Equal(2, updates.Count);
    }
}
