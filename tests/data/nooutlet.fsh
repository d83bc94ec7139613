# A column whose outlet is not connected: no plot can be made.
version 34.0
time 20
interval 1
components A B
block B1 chrom_column
stream S1 chrom_Material_Connection - B1
context B1

history S1 F A B
0 1 1 1
20 1 1 1
