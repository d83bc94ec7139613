# A column whose outlet is not connected: no plot can be made.
version 34.0
time 20
interval 1
components H A B
block X1 ionx_column H
stream S1 ionx_Material_Connection - X1
context X1

history S1 F A B
0 1 1 1
20 1 1 1
