namespace InventoryCS
{
    // The text printed on a product's label.
    public static class Labels
    {
        public static string For(Product product)
        {
            return "Product '" + product.Code + "' (" + product.Category + ")";
        }
    }
}
