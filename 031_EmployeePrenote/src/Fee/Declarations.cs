namespace Fee {
    
    
    /// <summary>
    /// Holds only an empty version constant. This namespace defines no types.
    /// </summary>
    public struct Declarations {
        /// <summary>Defines the file schema version</summary>
        public const string SchemaVersion = "";
    }
}
