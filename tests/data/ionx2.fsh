# Two ion-exchange columns in H form: S1 -> X1 -> S2 (Na peak at 2 min, K at 3),
# S3 -> X2 -> S4 (Na peak at 3 min, K at 4); S5 is a feed that can be chosen as reference inlet.
version 34.0
time 6
interval 1
strategy batch
cyclic no
cycle_time 0
components H Na K
block X1 ionx_column H
block X2 ionx_column H
stream S1 ionx_Material_Connection - X1
stream S2 ionx_Material_Connection X1 -
stream S3 ionx_Material_Connection - X2
stream S4 ionx_Material_Connection X2 -
stream S5 ionx_Material_Connection - -
context X1

history S1 F H Na K
0 1 0 1 1
6 1 0 1 1

history S2 F H Na K
0 1 1 0 0
1 1 1 0.1 0
2 1 0 0.6 0.1
3 1 0 0.1 0.6
4 1 0 0 0.1
6 1 0 0 0

history S3 F H Na K
0 1 0 1 1
6 1 0 1 1

history S4 F H Na K
0 1 1 0 0
2 1 1 0.1 0
3 1 0 0.6 0.1
4 1 0 0.1 0.6
5 1 0 0 0.1
6 1 0 0 0

history S5 F H Na K
0 1 0 2 2
6 1 0 2 2
