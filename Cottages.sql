-- The Cottages database: the Guests table that ToGuests (001) and Gdata (002) read and write.
-- Sizes as the adapters' parameters give them; Phone is the key that updates and deletes match on.
CREATE TABLE Guests (
    [Last Name] varchar(15) NULL,
    [First Name] varchar(25) NULL,
    Street varchar(50) NULL,
    City varchar(25) NULL,
    State varchar(2) NULL,
    Zip varchar(10) NULL,
    Phone varchar(12) NOT NULL PRIMARY KEY,
    email varchar(30) NULL,
    [Last Visit Date] varchar(50) NULL,
    Room varchar(50) NULL
)
