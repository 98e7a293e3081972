using System;
using System.Collections.Generic;

namespace InventoryCS
{
    // Where a product belongs.
    public enum Category
    {
        Tools,
        Parts
    }

    // Raised when the stock of a product changes.
    public delegate void StockChanged(string code, int quantity);

    // Anything that holds stock.
    public interface IStock
    {
        int Quantity { get; }
        void Add(int count);
    }

    // One product on the shelf.
    public class Product : IStock
    {
        private int quantity;

        // Makes a product with no stock.
        public Product(string code, Category category)
        {
            Code = code;
            Category = category;
        }

        // The product code, as printed on the label.
        public string Code { get; private set; }

        public Category Category { get; private set; }

        // How many are on the shelf.
        public int Quantity
        {
            get { return quantity; }
        }

        /// <summary>Adds to the stock; a negative count takes away.</summary>
        public void Add(int count)
        {
            quantity = Math.Max(0, quantity + count);
        }
    }
}
