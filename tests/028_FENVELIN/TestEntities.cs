using FENVELIN;

namespace FENVELIN.Tests
{
    // An auditable entity over the role table, written as the parts write theirs.
    [ALAuditableDataEntity]
    public class AuditedRole : CDataEntity
    {
        public AuditedRole(string connectionString) : base("role", "id", "Id", connectionString, true) { }

        public string Name { get; set; }
        public int AccessMode { get; set; }

        protected override void SetFieldPropertyMappings()
        {
            AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.cString);
            AddFieldPropertyMap("access_mode", "AccessMode", CData.SQLFormatEnum.cNumeric);
        }

        protected override void SetForeignObjectExposers() { }
        protected override void SetChildObjectExposers() { }
        public override object GetNewInstance() => new AuditedRole(ConnectionString);
        public override object SetMasterRelationShip(object masterRelation) => null;
        public override void AddChild(object obj) { }
    }

    // An auditable entity over the login table, with a flag held as a Boolean.
    [ALAuditableDataEntity]
    public class AuditedLogin : CDataEntity
    {
        public AuditedLogin(string connectionString) : base("accesor", "id", "Id", connectionString, true) { }

        public string Name { get; set; }
        public bool Barred { get; set; }

        protected override void SetFieldPropertyMappings()
        {
            AddFieldPropertyMap("name", "Name", CData.SQLFormatEnum.cString);
            AddFieldPropertyMap("barred", "Barred", CData.SQLFormatEnum.cNumeric);
        }

        protected override void SetForeignObjectExposers() { }
        protected override void SetChildObjectExposers() { }
        public override object GetNewInstance() => new AuditedLogin(ConnectionString);
        public override object SetMasterRelationShip(object masterRelation) => null;
        public override void AddChild(object obj) { }
    }
}
