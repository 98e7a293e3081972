namespace InventoryCS
{
    // The text printed on a product's label.
    public static class Labels
    {
        public static string For(Product product)
        {
            return product.Code + " (" + product.Category + ")";
        }
    }
}
