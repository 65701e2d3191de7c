using System;
using System.Collections;
using System.Collections.Generic;

using PtxUtils;

namespace Linguistics
{
	/// <summary>	A set of catalogs. Provides faster access to get catalogs by item type. </summary>
    public sealed class CatalogSet
    {
        public readonly Corpus Corpus; 
        private readonly Dictionary<Type, Catalog> itemTypeToCatalog;
		
		/// <summary>	Constructor. </summary>
		/// <param name="corpus">	The corpus. </param>
        public CatalogSet(Corpus corpus)
        {
            this.Corpus = corpus;
            itemTypeToCatalog = new Dictionary<Type, Catalog>();
        }
		
		/// <summary>	Adds a catalog. </summary>
		/// <param name="catalog">	The catalog. </param>
        public void AddCatalog(Catalog catalog)
        {
            itemTypeToCatalog.Add(catalog.ItemType, catalog);
        }
		
		/// <summary>	Returns the catalog of the designated type. </summary>
		/// <param name="itemType">	Type of the item. </param>
		/// <returns>	The catalog. </returns>
        public Catalog this[Type itemType] 
        { 
            get 
			{
			    Catalog catalog;
                // Returns null for unregistered types instead of throwing.
                itemTypeToCatalog.TryGetValue(itemType, out catalog);
                return catalog;
            }
        }
		
		/// <summary>	Gets all catalogs. </summary>
		/// <value>	The catalogs. </value>
	    public IEnumerable<Catalog> Catalogs { get {
            return itemTypeToCatalog.Values;
	    }}
    }
}
