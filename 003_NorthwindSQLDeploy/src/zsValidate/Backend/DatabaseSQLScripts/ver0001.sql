-- Version 1: creates the sample database.
CREATE DATABASE SSWSQLDeployNorthwindSample
GO
