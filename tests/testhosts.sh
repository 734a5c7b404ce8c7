#!/bin/sh
# Test hosts for discovery, in network namespaces made here: a bridge mpcbr0 (10.213.77.1/24,
# MAC 0a:00:00:00:00:01) with mpc-unit (10.213.77.2, MAC in a product range) and mpc-other
# (10.213.77.3) behind it. "up" makes them, "down" removes them.
if [ "$1" = up ]; then
  ip link add mpcbr0 type bridge && ip link set mpcbr0 address 0a:00:00:00:00:01 &&
  ip addr add 10.213.77.1/24 dev mpcbr0 && ip link set mpcbr0 up || exit 1
  for host in "unit 2 00:50:c2:ac:61:01" "other 3 02:00:00:00:00:03"; do
    set -- $host
    ip netns add mpc-$1 && ip link add mpc-$1 type veth peer name eth0 netns mpc-$1 &&
    ip link set mpc-$1 master mpcbr0 up && ip -n mpc-$1 link set eth0 address $3 up &&
    ip -n mpc-$1 addr add 10.213.77.$2/24 dev eth0 || exit 1
  done
else
  ip netns del mpc-unit; ip netns del mpc-other; ip link del mpcbr0
fi 2>/dev/null
exit 0
