-- Sample rows for trying the programs and for the tests.
INSERT INTO Products (prod_pk, prod_Name, prod_Price) VALUES
    (1, 'Coffee beans 1 kg', 12.50),
    (2, 'Tea & herbs', 4.25),
    (3, 'Espresso cup', 3.00);

INSERT INTO OrderItems (orit_pk, orit_or_pk, orit_prod_pk, orit_Quantity, orit_Created) VALUES
    (1, 1001, 1, 2, '2024-03-01 09:30:00'),
    (2, 1001, 2, 1, '2024-03-01 09:31:00'),
    (3, 1002, 3, 4, '2024-03-02 14:00:00'),
    (4, 1003, 1, 10, '2024-03-05 11:15:00'),
    (5, 1003, 3, 6, '2024-03-05 11:16:00'),
    (6, 1001, 3, 1, '2024-03-03 08:00:00');

INSERT INTO Sale (SaleId, Customer, Product, Quantity, Amount, SaleDate) VALUES
    (1, 'Ana Lopez', 'Coffee beans 1 kg', 2, 25.00, '2024-03-01 09:30:00'),
    (2, 'Bob <Builder>', 'Tea & herbs', 1, 4.25, '2024-03-02 10:00:00'),
    (3, 'Chen Wei', 'Espresso cup', 6, 18.00, '2024-03-05 11:16:00');
