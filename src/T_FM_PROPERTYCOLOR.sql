CREATE TABLE T_FM_PROPERTYCOLOR (
    Category VARCHAR(255),
    PropertyName VARCHAR(255),
    PropertyValue VARCHAR(255),
    PropertyValueGT VARCHAR(255),
    PropertyValueLT VARCHAR(255),
    PropertyValueNEqu VARCHAR(255),
    PropertyValueLike VARCHAR(255),
    OperatorSort INTEGER,
    Alpha INTEGER,
    Red INTEGER,
    Green INTEGER,
    Blue INTEGER,
    Hatch INTEGER
);
