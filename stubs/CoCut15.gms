Placeholder for the CoCut macro for CorelDRAW (version 15); stands in for the maker's file.
